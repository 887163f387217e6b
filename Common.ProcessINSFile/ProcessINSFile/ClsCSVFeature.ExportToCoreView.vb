' Writes one CSV feature as measurement-program text to a StreamWriter and supplies the alignment
' and vector data that feature needs. ExportToCoreView builds a feature-definition line from the
' coordinates, then chooses the geometry by company setting, then by operation type or measurement
' strategy and finally by standard-part type. For the non-CAT path it follows that line with
' construct or measure blocks, strategy parameters, text lines and tolerance data, in that order.
' The other members read shared state on the same object, such as OPR, AlnAxis,
' RPSAlignmentFeature and the coordinate properties. GetEinstellpunktAchsenFromAlignmentCommand
' and AssignWrappedPOPointCommand also overwrite some of that state.
Option Explicit On
Imports System.ComponentModel

Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports Common.Math
Imports Common.Math.SOLLETIX
Imports Common.SerializableCommentClasses

Namespace ProcessINSFile
Partial Public Class ClsCSVFeature
    Implements ICloneable
    Implements INotifyPropertyChanged
    Implements ICSVFeature


    ''' <summary>
    ''' Exportiert das aktuelle Feature im Core View Format in den ExportTarget-Stream.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExportToCoreView(ByRef SW As System.IO.StreamWriter, Optional sRMEAS_ID As String = "") As Boolean
        ' Used only as the message-box caption when an exception is caught.
        Dim MethodeName As String = String.Format("{0} - {1}", ConstClassName, "ExportToCoreView")
        Dim Erg As Boolean = False
        Try
            ' Flushing first pushes out text from earlier writes, so lines already exported for
            ' previous features reach the target before this feature's lines.
            SW.Flush()


            ' Collects the measure block and parameter comment lines for the non-CAT path. They
            ' are written only after the feature line and any CONST line.
            Dim BlockDefinitionText As New List(Of String)

            ' Every branch appends its geometry to this prefix. For a feature named P1 the prefix
            ' is "F(P1) = FEAT / ".
            Dim Featureinfo As String = "F(" & Me.CSVFeatureName & ") = FEAT / "


            ' Runs before any strategy value is read from MST below.
            Me.GetOriginalMessStrategyName()


            '*****************************************************************************************
            'Einfügen Kommando Prüfpunkt
            '*****************************************************************************************
            If Not String.IsNullOrEmpty(sRMEAS_ID) Then
                ' A passed-in ID is wrapped as ", FA(id)". The TELRILIN_MEASURE_REF value from the
                ' strategy is appended to the RMEAS line exactly as stored.
                sRMEAS_ID = ", FA(" & sRMEAS_ID & ")"
            ElseIf Me.MST IsNot Nothing Then
                ' If there is no ID argument and no MST, sRMEAS_ID stays empty and the measure
                ' block below uses MEAS instead of RMEAS.
                sRMEAS_ID = Me.MST.FindParamValueByRolename("TELRILIN_MEASURE_REF")
            End If

            ' Position and direction in one comma list. With X=1, Y=2, Z=3, I=0, J=0, K=1 this
            ' gives "CART, 1, 2, 3, 0, 0, 1". These values are concatenated with default string
            ' conversion, unlike the standard-part values further down.
            Dim Ist As String = "CART," & " " & Me.X & ", " & Me.Y & ", " & Me.Z & ", " & Me.I & ", " & Me.J & ", " & Me.K
            Dim Var1Value As String

            ' The CAT branch writes only a blank line and the feature line. It emits no measure
            ' block, text lines or tolerance data, and it never uses sRMEAS_ID.
            Select Case Me.Parent.CSVSettings.Firma
                Case ENUM_COMPANIES.CAT
                    '*****************************************************************************************
                    'Einfügen Kommando Konstruktionselement für CAT
                    '*****************************************************************************************

                    Var1Value = Me.Var1
                    If String.IsNullOrEmpty(Var1Value) Then
                        ' An empty Var1 is replaced by the text "-99" so the trailing size field
                        ' is never blank.
                        Var1Value = -99
                    End If

                    Select Case Me.CSVFeatureType
                        Case "PT"
                            Featureinfo = Featureinfo & "POINT," & " " & Ist
                        Case "BPT"
                            Featureinfo = Featureinfo & "EDGEPT," & " " & Ist & ", " & Me.I1 & ", " & Me.J1 & ", " & Me.K1
                        ' HEX features are exported with the same CIRCLE layout as CIR.
                        Case "CIR", "HEX"
                            Featureinfo = Featureinfo & "CIRCLE," & " " & Me.Orient & ", " & Ist & ", " & Var1Value
                        Case "SLT"
                            Featureinfo = Featureinfo & "CPARLN," & " " & Me.Orient & ", " & Me.Attr1 & ", " & Ist & ", " & Me.I1 & ", " & Me.J1 & ", " & Me.K1 & ", " & Me.Var2 & ", " & Var1Value
                        Case Else
                            Featureinfo = Featureinfo & Me.CSVFeatureType & ", " & Ist
                            ' Unrecognised types are still written, but the "$$" prefix makes the
                            ' line a DMIS comment rather than a feature definition. The method
                            ' still returns True.
                            Featureinfo = ("$$ - UNKOWN FEATURE - " & Featureinfo)
                    End Select

                    SW.WriteLine()
                    SW.WriteLine(Featureinfo)

                Case Else
                    '*****************************************************************************************
                    'Einfügen Kommando Konstruktionselement für alle anderen
                    '*****************************************************************************************

                    If Me.OPR.OperationType IsNot Nothing Then

                        ' Any feature that has an operation type is defined as a POINT, whatever
                        ' its strategy.
                        Featureinfo = Featureinfo & "POINT," & " " & Ist
                        Select Case Me.OPR.OperationType
                            ' SYM adds no measure block here. Its midpoint construction is written
                            ' after the feature line further down.
                            Case "SYM"
                                'nun kommt der Konstrukt Befehl ins Spiel

                            Case Else

                                If String.IsNullOrEmpty(sRMEAS_ID) Then
                                    BlockDefinitionText.Add("MEAS / POINT, F(" & Me.CSVFeatureName & "), 1")
                                Else
                                    ' With feature P1 and ID R7, this produces "RMEAS / POINT,
                                    ' F(P1), 1, FA(R7)".
                                    BlockDefinitionText.Add("RMEAS / POINT, F(" & Me.CSVFeatureName & "), 1" & sRMEAS_ID)
                                End If


                                'PTMEAS kann schon Nennmaße beinhalten
                                BlockDefinitionText.Add("   PTMEAS / " & "(" & Ist)
                                ' Each entry of the strategy's parameters follows the measure
                                ' block as a "$$ name, value" comment line.
                                BlockDefinitionText.Add("ENDMES")

                                If Me.MST IsNot Nothing Then
                                    For Each Param As oParamPair In Me.MST.ParamPairs
                                        BlockDefinitionText.Add("$$ " & Param.ParamName & ", " & Param.ParamValue)
                                    Next
                                End If
                        End Select

                    Else
                        'KomponentenElement?

                        If Me.MST IsNot Nothing Then
                            ' With no operation type, the parameter comments are queued before the
                            ' strategy is even checked. An unknown strategy then discards them
                            ' when the method returns.
                            For Each Param As oParamPair In Me.MST.ParamPairs
                                BlockDefinitionText.Add("$$ " & Param.ParamName & ", " & Param.ParamValue)
                            Next
                            Var1Value = Me.Var1
                            If String.IsNullOrEmpty(Var1Value) Then
                                ' Same "-99" fallback as in the CAT branch. It is applied here
                                ' because several strategies below append Var1Value as the size.
                                Var1Value = -99
                            End If
                            Select Case Me.MST.StrategyName
                                ' If MST is Nothing, none of these cases runs. The feature line is
                                ' then written as the bare prefix without geometry.
                                Case "TELRILIN_AA", "TELRILIN_AC"
                                    Featureinfo = Featureinfo & "POINT," & " " & Ist
                                Case "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LE", "TELRILIN_LF", "TELRILIN_LG"
                                    ' Without a Normteil, only TELRILIN_LC and TELRILIN_LE get a sphere or
                                    ' circle. Every other L strategy is a point.
                                    If Me.Normteil Is Nothing Then
                                        Select Case Me.MST.StrategyName
                                            Case "TELRILIN_LC"
                                                Featureinfo = Featureinfo & "SPHERE, INNER, " & Ist & ", " & Var1Value
                                            Case "TELRILIN_LE"
                                                Featureinfo = Featureinfo & "CIRCLE, INNER, " & Ist & ", " & Var1Value
                                            Case Else
                                                Featureinfo = Featureinfo & "POINT," & " " & Ist
                                        End Select

                                    Else
                                        ' A recognised standard part type overrides the strategy.
                                        ' Its own dimensions are used instead of Var1, and they
                                        ' are formatted with the invariant culture so the decimal
                                        ' separator is always a period.
                                        Select Case Me.Normteil.Typ
                                            Case NORMTEILTYP.UNBEKANNT
                                                Featureinfo = Featureinfo & "POINT," & " " & Ist
                                            Case NORMTEILTYP.GEWINDE
                                                'Normteil
                                                Featureinfo = Featureinfo & "CIRCLE, INNER, " & Ist & ", " & Var1Value
                                            Case NORMTEILTYP.GEWINDESTIFT
                                                Dim h As Double = Me.Normteil.Gewindestift.H
                                                ' The thread-pin height is written negated. With D=8
                                                ' and H=12 the line ends "…, 8, -12".
                                                Featureinfo = Featureinfo & "CYLNDR, INNER, " & Ist & ", " & Me.Normteil.Gewindestift.D.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & (-h).ToString(Globalization.CultureInfo.InvariantCulture)
                                            Case NORMTEILTYP.KEGEL
                                                Dim T As Double = Me.Normteil.Kegel.T
                                                ' The cone length is the sum of three dimensions.
                                                ' With T=2, H=10 and R=1, s is 13.
                                                Dim s As Double = T + Me.Normteil.Kegel.H + Me.Normteil.Kegel.R
                                                Featureinfo = Featureinfo & "CONE, INNER, " & Ist & ", " & Me.Normteil.Kegel.D1.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & Me.Normteil.Kegel.D2.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & s.ToString(Globalization.CultureInfo.InvariantCulture)
                                            Case NORMTEILTYP.KUGEL
                                                Featureinfo = Featureinfo & "SPHERE, INNER, " & Ist & ", " & Me.Normteil.Kugel.D.ToString(Globalization.CultureInfo.InvariantCulture)
                                            Case NORMTEILTYP.ZYLINDER
                                                Dim s As Double = Me.Normteil.Zylinder.H
                                                ' As with the thread pin, the cylinder height is
                                                ' written negative. With D=10 and H=5 the line ends
                                                ' "…, 10, -5".
                                                Featureinfo = Featureinfo & "CYLNDR, INNER, " & Ist & ", " & Me.Normteil.Zylinder.D.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & (-s).ToString(Globalization.CultureInfo.InvariantCulture)
                                            ' Any other standard-part type appends no geometry, so
                                            ' only the prefix is written for this feature.
                                            Case Else
                                        End Select
                                    End If

                                Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD", "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD"
                                    Featureinfo = Featureinfo & "CIRCLE, INNER, " & Ist & " ," & Var1Value
                                Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                                    ' ROUND and FLAT slots share one layout: the position, the
                                    ' second direction (I1, J1, K1), then Var2 and Var1Value.
                                    Featureinfo = Featureinfo & "CPARLN, INNER, ROUND, " & Ist & ", " & Me.I1 & ", " & Me.J1 & ", " & Me.K1 & ", " & Me.Var2 & ", " & Var1Value
                                Case "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI"
                                    Featureinfo = Featureinfo & "CPARLN, INNER, FLAT, " & Ist & ", " & Me.I1 & ", " & Me.J1 & ", " & Me.K1 & ", " & Me.Var2 & ", " & Var1Value
                                Case "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD"
                                    Featureinfo = Featureinfo & "CIRCLE, INNER, " & Ist & ", " & Var1Value
                                ' Returning here happens before anything of this feature is
                                ' written, so an unknown strategy leaves no partial output and
                                ' gives False.
                                Case Else
                                    'unbekant Strategie
                                    Return False
                            End Select

                        End If

                    End If

                    SW.WriteLine()
                    SW.WriteLine(Featureinfo)


                    ' When OperationType is Nothing, this comparison is False in Visual Basic, so
                    ' no CONST line is written for that case.
                    If Me.OPR.OperationType = "SYM" Then
                        Dim ConstItem As String = "CONST / POINT, F(" & Me.OPR.Name & "), MIDPT"
                        For Each F As ClsCSVFeature In Me.OPR.FeatureInExecutionOrder
                            ' With operation S1 over features A and B, the line becomes "CONST /
                            ' POINT, F(S1), MIDPT, FA(A), FA(B)". The features are listed in
                            ' execution order.
                            ConstItem = ConstItem & ", FA(" & F.CSVFeatureName & ")"
                        Next
                        SW.WriteLine(ConstItem)
                    End If

                    ' The queued measure block and parameter lines come after the feature line and
                    ' any CONST line.
                    For Each sItem As String In BlockDefinitionText
                        SW.WriteLine(sItem)
                    Next
                    SW.Flush()

                    ' The text lines are preceded by a blank line, and only when there is at least
                    ' one item.
                    If Me.TXT IsNot Nothing AndAlso Me.TXT.Items IsNot Nothing AndAlso Me.TXT.Items.Count > 0 Then
                        SW.WriteLine()
                        For Each Terminit As String In Me.TXT.Items
                            ' Each item is wrapped in single quotes inside a TEXT/OUTFIL command.
                            ' The item text is inserted as it is.
                            Dim strAddText As String = "TEXT/OUTFIL, '" & Terminit & "'"
                            SW.WriteLine(strAddText)
                            SW.Flush()
                        Next
                    End If

                    '*****************************************************************************
                    'Einfügen der Datei MP_Tolerandaten.DMIS aus dem Verzeichniss
                    'Users\Public\Documents\SOLLETIX_Data\DMIS Files\CATIA_TOL_MP
                    '*****************************************************************************
                    Write_TGToDMISFile(SW, Me.CSVFeatureName)

            End Select
            ' Reached only without an exception. The unknown-strategy path has already returned
            ' False.
            Erg = True

        Catch ex As Exception
            ' Any exception is reported to the user and the method returns False. Lines already
            ' written for this feature remain in the stream.
            Windows.MessageBox.Show(ex.Message, MethodeName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        Finally


        End Try

        Return Erg

    End Function

    ''' <summary>
    ''' Rückgabe des CSVFeature-Objekts.
    ''' </summary>
    Public Function GetCSVFeature() As ClsCSVFeature Implements ICSVFeature.GetCSVFeature

        Dim MethodeName As String = "GetCSVFeature"

        GetCSVFeature = Nothing
        Try

            ' The method returns the instance itself. It is never a copy.
            GetCSVFeature = Me
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, MethodeName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Erzeugt die Achsdefinitionskommentare
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPRSOrESPAlignCommentForFeature(_CSVFeature As ClsCSVFeature) As String

        Dim MethodeName As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetPRSOrESPAlignCommentForFeature")

        GetPRSOrESPAlignCommentForFeature = String.Empty
        Try
            Dim retVal As String = String.Empty
            Dim Achse As PMPAlnAxis = Nothing
            Dim BlockDefinitionText As New List(Of String)

            '*****************************************************************************************
            'Einfügen Anfahrrichtung, einstellpunktrichtung
            '*****************************************************************************************
            If Me.OPR IsNot Nothing AndAlso Me.OPR.ID IsNot Nothing AndAlso Me.OPR.AlnAxis IsNot Nothing Then
                ' The operation's axis is preferred only when the operation exists and has both an
                ' ID and an axis. Otherwise the feature's own axis is used.
                Achse = Me.OPR.AlnAxis
            Else
                Achse = Me.AlnAxis
            End If

            ' The comment text comes entirely from the chosen axis object. If that axis is
            ' Nothing, the exception is shown and an empty string is returned.
            retVal = Achse.CreateFeatureRPSAlignmentComment(_CSVFeature)

            Return retVal


        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, MethodeName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' rückgabe Vektor welcher mit PMAC vergleichbar ist. Variante Lanromex.
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReportVectorFromCommandForLanromex(Cmd As PCDLRN.Command) As Vektor3

        Dim MethodName As String = "GetReportVectorFromCommandForLanromex()"
        Dim Vektor As New Vektor3
        Try

            '*****************************************************************************************
            'Der Vektor aus der POP Anweisung kann nicht einfach übernommen werden, da Lanromex Merkmale
            'immer zum Kopf hin verfahren.
            'Achtung: Die Querschnittsbedinung löst dieses Ansinnen, die Regel wird hier also Verletzt
            '         wenn der QSSP Parameter noch mit z.B. *-X kombiniert wurde
            '         Andererseit sehe ich keine Veranlassung, dass bei der Verwendung von Lanromex Baugruppen
            '         Abweichungen zur Kopfseite überhaupt vorkommen können
            '(Aus diesem Grunde muss der Vektor im Prüfplan aus der AnlBefehl übernommen werden)
            '(und der im Reportbereich)
            '*****************************************************************************************

            Vektor.I = CDbl(Me.IUnflipped)
            ' The default result is the stored unflipped direction. It is also returned for
            ' non-feature commands and after any exception.
            Vektor.J = CDbl(Me.JUnflipped)
            Vektor.K = CDbl(Me.KUnflipped)


            If Not Cmd.IsFeature Then
                Return Vektor
            End If

            Dim FA As New Vektor3


            ' Reads the command's vector into FA, using enumeration values given as fixed numbers.
            Cmd.FeatureCommand.GetVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(2, PCDLRN.FDATA_DATASET), FA.I, FA.J, FA.K)
            ' When the approach direction is forced, the command's vector is returned unchanged
            ' and no axis check is made.
            If Me.LanromexIDAttributes.IsRTForcedToApproachDirection Then
                Return FA
            End If

            Dim Achse As PCDLRN.ENUM_AXIS_TYPE
            Achse = Common.Math.SOLLETIX.Structures.Vektor3.GetPCDLevelAxisForVW(FA, False)


            ' The sign of Y selects which range of axis values flips the vector. A Y of exactly 0
            ' takes the second branch.
            If CDbl(Me.Y) < 0 Then
                Select Case Achse
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE) To CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        ' For example, with Y = -5 and an axis value of 3, the result is -FA. With
                        ' Y = 5 and an axis value of 2, FA is returned as it is.
                        Return -FA
                    Case Else
                        Return FA
                End Select

            Else
                Select Case Achse
                    Case CType(3, PCDLRN.ENUM_AXIS_TYPE) To CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        Return -FA
                    Case Else
                        Return FA
                End Select
            End If

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, MethodName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally

        End Try

        Return Vektor

    End Function


    ''' <summary>
    ''' Erzeugt die Einstellpunkt - Achsenkommentare abhängig von den RPS Bedingungen
    ''' </summary>
    ''' <returns>Liste der RPSAchsanweisungen</returns>
    ''' <remarks></remarks>
    Public Function GetEinstellpunktAchsenFromAlignmentCommand() As String()

        Dim MethodeName As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetEinstellpunktAchsenFromAlignmentCommand")


        Dim retVal() As String = {}

        Try

            '*****************************************************************************************
            'Erzeuge Expliziten Einstellpunkt in allen Achsen die in cmdAlign in den ANL Kommandos Translations or Rotationsachsen sind (vorher in RPS Ansinnen).
            '*****************************************************************************************
            'von aussen definiert
            If Me.RPSAlignmentFeature IsNot Nothing Then
                ' The list is emptied first so that it only ever holds axes added during this
                ' call.
                Me.RPSAlignmentFeature.AdjustAxisList.Clear()
            End If
            Common.Math.SOLLETIX.Structures.Vektor3.GetPCDLevelAxisForVW(New Vektor3(CDbl(Me.I), CDbl(Me.J), CDbl(Me.K)), False)

            ' Explicit axis flags take priority. They replace RPSAlignmentFeature with a new
            ' object and return the flagged axes in X, Y, Z order, skipping the RPS logic.
            If Me.AlnAxis.fx OrElse Me.AlnAxis.fy OrElse Me.AlnAxis.fz Then
                Me.RPSAlignmentFeature = New o321AlignmentFeature
                If Me.AlnAxis.fx Then Me.RPSAlignmentFeature.AdjustAxisList.Add("X")
                If Me.AlnAxis.fy Then Me.RPSAlignmentFeature.AdjustAxisList.Add("Y")
                If Me.AlnAxis.fz Then Me.RPSAlignmentFeature.AdjustAxisList.Add("Z")
                Return Me.RPSAlignmentFeature.AdjustAxisList.ToArray()
            End If


            If Me.IsRPS Then
                '*****************************************************************************************
                'rps logik. Es werden immer  private Kopien verwendet, da in Überführungsroutinen zwischen den Blöcken
                'das Verfahren für die Einstellpunkte globalisiert wird
                '*****************************************************************************************
                '(weil ich das nirgends gefunden habe welchen sPres dabei übergeben werden
                'muss ich auf die Subroutine aussen verzichten)
                If Me.RPSAlignmentFeature Is Nothing OrElse Me.RPSAlignmentFeature.WKSAlignment Is Nothing Then Return New String() {}


                ' RPS Anteil dann, sprich transformation
                Dim CmdAlign As PCDLRN.AlignCmnd = Me.RPSAlignmentFeature.WKSAlignment.Cmd321Align.AlignmentCommand

                ' Only the three level-feature values add an axis. The command's level axis values
                ' 1, 2 and 0 map to X, Y and Z, and any other value adds nothing.
                Select Case Me.RPSAlignmentFeature.IsLevelFeature
                    Case o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT1, o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT2, o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT3
                        Select Case CmdAlign.IterativeLevelAxis
                            Case CType(1, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("X")
                            Case CType(2, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Y")
                            Case CType(0, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Z")
                        End Select
                End Select

                ' The rotate and origin checks follow the same mapping, so one feature can add up
                ' to three entries, and the same axis can appear more than once.
                Select Case Me.RPSAlignmentFeature.IsRotateFeature
                    Case o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT1, o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT2
                        Select Case CmdAlign.IterativeRotateAxis
                            Case CType(1, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("X")
                            Case CType(2, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Y")
                            Case CType(0, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Z")
                        End Select

                End Select

                Select Case Me.RPSAlignmentFeature.IsOriginFeature
                    Case o321AlignmentFeature.IS_ORGIN_FEATURE.ORIGIN_FEAT
                        Select Case CmdAlign.IterativeOriginAxis
                            Case CType(1, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("X")
                            Case CType(2, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Y")
                            Case CType(0, PCDLRN.PAXISTYPE)
                                Me.RPSAlignmentFeature.AdjustAxisList.Add("Z")
                        End Select

                End Select

                '*****************************************************************************
                'Reihenfolge sortieren
                '*****************************************************************************
                Dim newAdjustList As New List(Of String)
                ' Three passes rebuild the list in X, Y, Z order and keep duplicates. For example,
                ' Z, X, Z becomes X, Z, Z.
                For Each s As String In Me.RPSAlignmentFeature.AdjustAxisList
                    If String.Equals("X", s) Then newAdjustList.Add("X")
                Next
                For Each s As String In Me.RPSAlignmentFeature.AdjustAxisList
                    If String.Equals("Y", s) Then newAdjustList.Add("Y")
                Next
                For Each s As String In Me.RPSAlignmentFeature.AdjustAxisList
                    If String.Equals("Z", s) Then newAdjustList.Add("Z")
                Next
                Me.RPSAlignmentFeature.AdjustAxisList = newAdjustList
                Return Me.RPSAlignmentFeature.AdjustAxisList.ToArray()
            End If

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, MethodeName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try

        ' Returned empty when neither the axis flags nor IsRPS apply, or when an exception
        ' occurred.
        Return retVal
    End Function


    ''' <summary>
    ''' Getter. Create's  new Point by parameter
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Center As Common.Math.SOLLETIX.Point
        Get
            ' Each coordinate passes through CDbl, so reading Center throws when X, Y or Z cannot
            ' be converted to a number.
            Return New Common.Math.SOLLETIX.Point(CDbl(Me.X), CDbl(Me.Y), CDbl(Me.Z))
        End Get

    End Property

    ''' <summary>
    ''' Assigns a PC Command. Could be used with circle point or commad
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <remarks></remarks>
    Public Function AssignWrappedPOPointCommand(cmd As PCDLRN.Command) As ENUM_AUTOMOVE

        Dim MethodName As String = String.Format("{0} - {1}", ConstClassName, "AssignWrappedPOPointCommand")
        Dim erg As ENUM_AUTOMOVE = ENUM_AUTOMOVE.AutoMoveNotDefined
        Try
            ' Replaces any earlier wrapped command. The auto-move values below are all read from
            ' this new wrapper.
            Me.WrappedPOPunkt = New ClsCommandWrapper(cmd, Nothing)
            Me.AutoMoveDistance = Me.WrappedPOPunkt.WFeature.AutoMoveDistance
            Try
                ' A failure here is ignored on purpose, so AutoMoveDistance2 keeps its previous
                ' value and the move type is still read.
                Me.AutoMoveDistance2 = Me.WrappedPOPunkt.WFeature.AutoMoveDistance2
            Catch ex1 As Exception

            End Try

            Me.AutoMoveType = Me.WrappedPOPunkt.WFeature.AutoMoveType
            ' The caller receives the move type. It is AutoMoveNotDefined when any read before this point failed.
            erg = Me.AutoMoveType

        Catch ex As Exception
            ' An exception is reported to the user, and the method then returns
            ' AutoMoveNotDefined.
            Windows.MessageBox.Show(ex.Message, MethodName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally

        End Try
        Return erg

    End Function

End Class
End Namespace
