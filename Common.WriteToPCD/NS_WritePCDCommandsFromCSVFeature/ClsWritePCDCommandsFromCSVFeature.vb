Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports PCDLRN
Imports Common
Imports Common.BasisKlassen
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.CommonEnumerations


Namespace NS_WritePCDCommandsFromCSVFeature

    ''' <summary>
    ''' An instance is bound to the single CSV feature given to the constructor: all helper writers
    ''' below are created for that feature, and the fields CM_DimensionCommand, DimensionCommand,
    ''' CommentList and i_ActArm keep their values from one call to the next on the same instance.
    ''' </summary>
    Public Class ClsWritePCDCommandsFromCSVFeature
        Private Const ConstClassName As String = "ClsWritePCDCommandsFromCSVFeature"
        ''' <summary>
        ''' Used only to report progress in Schreibe_MessbareZylinderbohrungen; when it is Nothing
        ''' no progress is reported. The constructor assigns it last, so it stays Nothing if any
        ''' helper constructor before it throws.
        ''' </summary>
        Property AsyncWorker As System.ComponentModel.BackgroundWorker

        ''' <summary>
        ''' The helper writers from here down to SchreibeLangloch are all created in the constructor
        ''' for the same CSV feature; callers reach them through these properties, as
        ''' Schreibe_MessbareZylinderbohrungen does with SchreibeMerkmal on a per-bore writer.
        ''' </summary>
        Property SchreibeAusrichtung As Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWriteAlignment
        Property SchreibeVWAusrichtung() As oWriteAlignmentCommandsForVW
        Property SchreibeSuchlauf() As clsWriteSuchlaufCommandsForVW
        Property SchreibeGenericFeature() As oWriteGenericFeature
        Property SchreibeProjection() As oProjektion
        Property SchreibeConstGerade() As oConstLine
        Property SchreibeConstPunkt() As oConstPunkt
        Property SchreibeConstPlane() As oConstPlane
        Property CommandLabel() As oLabel
        Property SchreibeMove() As oMove
        Property SchreibeMerkmal() As clsWriteMerkmal
        Property GetData() As clsGetData
        Property SchreibePlane() As clsWritePlane
        Property SchreibeAutoCircle() As clsWriteAutoCircle
        Property SchreibeMeasCircle() As clsWriteMeasCircle
        Property SchreibeVectorPoint() As clsWriteVectorPoint
        Property SchreibeRechteckloch() As clsWriteRechteckloch
        Property SchreibeHexagon() As clsWriteHexagon
        Property SchreibeLangloch() As clsWriteLangloch

        ''' <summary>
        ''' Requires a non-Nothing feature whose Parent is also set, because CSVSettings is read
        ''' from the parent. A failure in any helper constructor is caught and shown, and the
        ''' properties assigned after the failing line, including AsyncWorker, stay Nothing on the
        ''' returned instance.
        ''' </summary>
        Public Sub New(ByVal CSVFeatureToBeWrittenToPP As ClsCSVFeature, ByVal AsyncBackgroundWorker As System.ComponentModel.BackgroundWorker)
            Try

                Me.CSVFeature = CSVFeatureToBeWrittenToPP
                ' Me.CSVSettings is the parent's settings object; the methods read OuputCase,
                ' Firma and PointType from it, while other places read CSVFeature.CSVSettings
                ' directly, so both must describe the same settings.
                Me.CSVSettings = CSVFeatureToBeWrittenToPP.Parent.CSVSettings


                Me.SchreibeAusrichtung = New ClsWriteAlignment(CSVFeatureToBeWrittenToPP) '13.03.2013
                Me.SchreibeVWAusrichtung = New oWriteAlignmentCommandsForVW(CSVFeatureToBeWrittenToPP)
                ' The helpers constructed with Me as second argument receive a reference to this
                ' writer in addition to the feature; the others get only the feature.
                Me.SchreibeSuchlauf = New clsWriteSuchlaufCommandsForVW(CSVFeatureToBeWrittenToPP, Me)
                Me.SchreibeGenericFeature = New oWriteGenericFeature(CSVFeatureToBeWrittenToPP)
                Me.SchreibeProjection = New oProjektion(CSVFeatureToBeWrittenToPP)
                Me.SchreibeConstGerade = New oConstLine(CSVFeatureToBeWrittenToPP)
                Me.SchreibeConstPunkt = New oConstPunkt(CSVFeatureToBeWrittenToPP)
                Me.SchreibeConstPlane = New oConstPlane(CSVFeatureToBeWrittenToPP)
                Me.CommandLabel = New oLabel(CSVFeatureToBeWrittenToPP)
                Me.SchreibeMove = New oMove(CSVFeatureToBeWrittenToPP)
                Me.SchreibePlane = New clsWritePlane(CSVFeatureToBeWrittenToPP)
                Me.SchreibeAutoCircle = New clsWriteAutoCircle(CSVFeatureToBeWrittenToPP)
                Me.SchreibeMeasCircle = New clsWriteMeasCircle(CSVFeatureToBeWrittenToPP, Me)
                Me.SchreibeVectorPoint = New clsWriteVectorPoint(CSVFeatureToBeWrittenToPP)
                Me.SchreibeRechteckloch = New clsWriteRechteckloch(CSVFeatureToBeWrittenToPP, Me)
                Me.SchreibeHexagon = New clsWriteHexagon(CSVFeatureToBeWrittenToPP, Me)
                Me.SchreibeLangloch = New clsWriteLangloch(CSVFeatureToBeWrittenToPP, Me)
                Me.SchreibeMerkmal = New clsWriteMerkmal(CSVFeatureToBeWrittenToPP, Me)
                Me.GetData = New clsGetData(CSVFeatureToBeWrittenToPP, Me)

                Me.AsyncWorker = AsyncBackgroundWorker
            Catch ex As Exception
                ' Shown with the Information icon and then swallowed, so the caller always gets an
                ' instance back, possibly with some helper properties left Nothing.
                MessageBox.Show(ex.Message, "ClsWritePCDCommandsFromCSVFeature - New()", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        Property FeatureIDInCurrentPP As String

        Property CSVFeature As ClsCSVFeature
        Property CSVSettings As oCSVSettings
        ''' <summary>
        ''' Starts as a new ChangeManager_LocationDimensionCommand; the dimension writers store the
        ''' begin object and each axis object in its slots as they are written, overwriting earlier
        ''' ones, so after several blocks it refers to the latest of each kind.
        ''' </summary>
        Property CM_DimensionCommand As New ChangeManager_LocationDimensionCommand
        Property CM_ProfileDimensionCommand As New ChangeManager_ProfileDimensionCommand
        ''' <summary>
        ''' Receives dimension commands through Add as the methods write them; which ones are added
        ''' differs per method, e.g. Schreibe_DimensionFürPAR adds the begin and end but not the T
        ''' location.
        ''' </summary>
        Property DimensionCommand As New PCDCommandClass
        ''' <summary>
        ''' Receives the tracefield commands written by Schreibe_Tracefield.
        ''' </summary>
        Property TracfieldCommand As New PCDCommandClass

        ''' <summary>
        ''' Last arm assignment this instance switched CurrentArm to; -1 means none yet, so the
        ''' first Sub_AssignArm call on an instance always sets CurrentArm.
        ''' </summary>
        Private i_ActArm As Integer = -1
        ''' <summary>
        ''' Set True by Sub_AssignArm when this instance toggles the program into master/slave mode
        ''' for a slave assignment.
        ''' </summary>
        Private m_IsMultipleArm As Boolean = False

        ''' <summary>
        ''' Reads through to the current CSVFeature on every access, so it reflects changes made to
        ''' the feature after construction.
        ''' </summary>
        ReadOnly Property LanromexIDAttributes As ClsLanromexIDAttributes
            Get
                Return CSVFeature.LanromexIDAttributes
            End Get
        End Property


#Region "Write Tracefield"
        ''' <summary>
        ''' Tracefield schreiben
        ''' </summary>
        Public Function Schreibe_Tracefield(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            ' Writes one tracefield holding the K fields of every axis of the feature. Cmd is
            ' returned unchanged when there are no LanromexIDAttributes or no value results. On
            ' success Cmd and the return value are the new tracefield; after an exception the
            ' return value is Nothing.
            Dim TracefieldValue As String

            Try

                ' Cmd.Parent is read before any early return, so a Nothing Cmd throws here and the
                ' catch makes the function return Nothing.
                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                TracefieldValue = String.Empty

                ' Without LanromexIDAttributes no tracefield is written; only the company code is
                ' traced.
                If CSVFeature.LanromexIDAttributes Is Nothing Then
                    Trace.WriteLine("ClsWritePCDCommandsFromCSVFeature - Schreibe_Tracefield() :" & CInt(CSVFeature.CSVSettings.Firma))
                    Return Cmd
                End If


                ' 02.04.2020
                ' CSVFeature.LanromexIDAttributes wird entweder durch Errechnen der erforderlichen Wellen- und Lochtoleranzen- und Ovalreferenzachseneingabe gefüllt oder
                ' in ClsCSVFeature.Calculate_KFields_TOL_AND_AlignmentLanromexIDAttributes()

                Dim Counter As Integer = -1

                ' KFieldsPerFeature holds one ClsKFieldsPerAxis per axis; an axis whose K2005,
                ' K2006 and K2434 values are all the enum's Nothing member is skipped entirely and
                ' adds neither text nor separator.
                For Each KFieldsPerAxis As ClsKFieldsPerAxis In CSVFeature.LanromexIDAttributes.KFieldsPerFeature
                    If (KFieldsPerAxis.K2005.Value = ENUM_K2005.[Nothing]) AndAlso (KFieldsPerAxis.K2006.Value = ENUM_K2006.[Nothing]) AndAlso (KFieldsPerAxis.K2434.Value = ENUM_K2434.[Nothing]) Then
                        '' NOP
                    Else
                        ' Counter counts the axes actually written, starting at 0, so the "|"
                        ' separator goes in front of every written axis except the first. Example:
                        ' axis X with K2005 "1" and K2434 "3" and axis Y with K2006 "2" give
                        ' "X=1;3|Y=2".
                        Counter = Counter + 1

                        ' Counter grows at most once per element of KFieldsPerFeature, so it stays
                        ' below Count and the upper bound never suppresses a separator.
                        If (Counter > 0 AndAlso Counter < CSVFeature.LanromexIDAttributes.KFieldsPerFeature.Count) Then
                            TracefieldValue = TracefieldValue & "|"
                        End If

                        ' The skip test above looks at the enum Value, while
                        ' Erstelle_TraceFieldValueNeu reads the sValue strings; an axis that
                        ' passes the test but has only empty sValue strings still contributes its
                        ' bare "AxisName=" part.
                        TracefieldValue = TracefieldValue & Erstelle_TraceFieldValueNeu(KFieldsPerAxis)
                    End If
                Next

                ' No tracefield is written when no axis contributed text, or when the collected
                ' text is exactly "||"; Cmd then comes back unchanged.
                If String.IsNullOrEmpty(TracefieldValue) OrElse String.Equals(TracefieldValue, "||") Then
                    Return Cmd
                End If

                ' The tracefield is added at the current insertion point; InsertionPointAfter(Cmd)
                ' is not called first, so the caller must have left the insertion point behind the
                ' command the tracefield belongs to.
                Cmd = Cmds.Add(OBTYPE.SP_TRACEFIELD, True)
                ' IsArmAssignmentUnconditioned is passed as False, so the global arm setting in
                ' Module_GlobalDeclarations may replace CSVFeature.ArmAssignment for this command.
                Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                TracfieldCommand.Add(Cmd)

                ' The trace ID is "QDAS_FLAG " followed by the feature name, e.g. "QDAS_FLAG P1"
                ' for a feature named P1.
                Cmd.PutText("QDAS_FLAG " & CSVFeature.CSVFeatureName, PCDLRN.ENUM_FIELD_TYPES.FT_TRACE_ID)

                Cmd.PutText("255", PCDLRN.ENUM_FIELD_TYPES.FT_QDAS_KEY)   ' DIM kann nur in WE,SR,PA,SM,FA,VC,DF als Tracefield hinzugefügt werden

                Cmd.PutText(TracefieldValue, PCDLRN.ENUM_FIELD_TYPES.FT_TRACE_STATE)   ' setzt die Bezugsachsen am Teileprogramm als Tracefield

                Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FT_QDAS_TYPE)
                Cmd.SetToggleString(idx:=0, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_QDAS_TYPE)

                Cmd.ReDraw()

                ' The insertion point moves behind the tracefield and the ByRef Cmd now refers to
                ' it, so the next command written follows the tracefield.
                Cmds.InsertionPointAfter(Cmd)

                Schreibe_Tracefield = Cmd

                Trace.WriteLine("ClsWritePCDCommandsFromCSVFeature - Schreibe_Tracefield() : " _
                                & "Done" & " - " & CSVFeature.CSVFeatureName)

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_Tracefield()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function
#End Region


#Region "Write FeatureLabel und FeatureComment"
        ''' <summary>
        ''' Only the ENUM_FIAT format gets a label command, placed directly after Cmd and named from
        ''' IXVIVANAttributes.FeatureAttributes.FeatureLabel. All other formats, and features with an
        ''' IppDmsFeature, return Cmd unchanged. After an exception the result is Nothing.
        ''' </summary>
        Public Function Schreibe_FeatureLabel(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            Try
                ' Features that come from IppDMS never get a label, whatever the format.
                If Not CSVFeature.IppDmsFeature Is Nothing Then
                    Return Cmd
                End If

                Dim Cmds As PCDLRN.Commands

                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.ENUM_FIAT
                        Trace.WriteLine("ClsWritePCDCommandsFromCSVFeature - Schreibe_FeatureLabel() :" & CInt(CSVFeature.CSVSettings.Firma))

                        Cmds = Cmd.Parent
                        ' The insertion point is set directly behind Cmd before the add, so the
                        ' label follows the feature no matter where the previous write left the
                        ' insertion point.
                        Cmds.InsertionPointAfter(Cmd)

                        Cmd = Cmds.Add(OBTYPE.LABELCMD, True)
                        Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                        ' IXVIVANAttributes and FeatureAttributes are read here without a Nothing
                        ' check, so ENUM_FIAT features that reach this line need both.
                        Cmd.ID = CSVFeature.IXVIVANAttributes.FeatureAttributes.FeatureLabel

                        Cmd.ReDraw()
                        ' After this the ByRef Cmd refers to the label and the insertion point
                        ' sits behind it, so the next command follows the label.
                        Cmds.InsertionPointAfter(Cmd)

                        Return Cmd

                    Case Else
                        Return Cmd
                End Select

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_FeatureLabel()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Merkmalskommentare
        ''' </summary>
        Public Function Schreibe_FeatureComment(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            ' Writes one message comment after the feature. Features with an IppDmsFeature, and
            ' the ENUM_BRADAZA, ENUM_NORRALOR and ENUM_FIAT formats, get none, and Cmd is returned
            ' unchanged.
            Try
                Trace.WriteLine("ClsWritePCDCommandsFromCSVFeature - Schreibe_FeatureComment() :" & CInt(CSVFeature.CSVSettings.Firma))

                ' The trace line above is written before this check, so the company code is traced
                ' even for IppDMS features that get no comment.
                If Not CSVFeature.IppDmsFeature Is Nothing Then
                    Return Cmd
                End If

                Dim Cmds As PCDLRN.Commands
                Dim Comment As PCDLRN.Comment

                Select Case CSVFeature.CSVSettings.Firma
                    ' These three formats get no feature comment from this method; any other
                    ' format continues to the comment below.
                    Case ENUM_COMPANIES.ENUM_BRADAZA, ENUM_COMPANIES.ENUM_NORRALOR, ENUM_COMPANIES.ENUM_FIAT
                        Return Cmd
                    Case Else
                        '' NOP
                End Select

                ' The insertion point is put behind Cmd before the add, so the comment follows the
                ' feature directly.
                Cmds = Cmd.Parent
                Cmds.InsertionPointAfter(Cmd)
                Cmds.InsertionPointAfter(Cmd)

                Cmd = Cmds.Add(OBTYPE.COMMENTCMD, True)
                Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)

                ' CommentCommand is the comment-specific view of the new command; the comment type
                ' and the text lines are set through it.
                Comment = Cmd.CommentCommand

                Comment.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.CT_MESSAGE
                ' Toggle 1 of the comment attribute field is selected for the comments written
                ' here.
                Cmd.SetToggleString(idx:=1, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)

                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.ENUM_FIAT
                        If (CSVFeature.IXVIVANAttributes IsNot Nothing) AndAlso (CSVFeature.IXVIVANAttributes.FeatureAttributes IsNot Nothing) Then
                            Dim commentList As List(Of String) = CSVFeature.IXVIVANAttributes.FeatureAttributes.FeatureCommentsList
                            For index As Integer = 0 To commentList.Count - 1
                                Dim Singlecomment As String = commentList(index)
                                Comment.SetLine(index + 1, Singlecomment)
                            Next
                        End If

                    Case Else
                        Comment.SetLine(1, ProcessThePPCommands.SharedPattern.SharedStrings.CSVFidesLineIndicator & " " & CSVFeature.CSVInputLine)

                End Select

                Cmd.ReDraw()
                ' As with the label, the ByRef Cmd ends up on the new comment and the insertion
                ' point behind it.
                Cmds.InsertionPointAfter(Cmd)

                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_FeatureComment()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function
#End Region


#Region "Dimensionskommentare"
        ''' <summary>
        ''' Holds the comments written by the last Schreibe_DimensionComment call; it is replaced
        ''' with a new empty list at the start of every call, so an early return leaves it empty.
        ''' </summary>
        Property CommentList As List(Of PCDLRN.Comment)

        ''' <summary>
        ''' Writes dimension comment lines for a feature through
        ''' Schreibe_KommentarzeilenFürCSVFeature; only the ENUM_FIAT format reaches that call, and
        ''' IppDMS features get nothing. Returns Cmd, or Nothing after an exception.
        ''' </summary>
        Public Function Schreibe_DimensionComment(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            Try
                ' The list is reset before the IppDMS check, so even an IppDMS feature clears the
                ' comments of a previous call on this instance.
                Me.CommentList = New List(Of PCDLRN.Comment)

                Trace.WriteLine("ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionComment() :" & CInt(CSVFeature.CSVSettings.Firma))

                If Not CSVFeature.IppDmsFeature Is Nothing Then
                    Return Cmd
                End If

                ' For formats other than ENUM_FIAT, a feature without TG and TOL returns here; one
                ' with TG or TOL passes, but reaches the NOP branch below, so those formats end
                ' with Cmd returned and nothing written.
                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.ENUM_FIAT
                        '' ok weiter unten prüfen ob TG oder TOL ODER TXT vorhanden

                    Case Else
                        If (CSVFeature.TG Is Nothing) AndAlso (CSVFeature.TOL Is Nothing) Then
                            Return Cmd
                        End If

                End Select

                ' A Nothing Cmd is turned into an exception carrying the feature name, which the
                ' catch shows; the function then returns Nothing.
                If Cmd Is Nothing Then
                    Throw New Exception("Cmd Is Nothing - " & CSVFeature.CSVFeatureName)
                End If

                Select Case CSVFeature.CSVSettings.Firma

                    Case ENUM_COMPANIES.ENUM_FIAT '24.03.2014
                        Dim hasTxt As Boolean = False

                        ' Only TXT_EXCEL_FILE imports are checked for text; any other import type
                        ' goes straight to writing the comment lines.
                        If CSVFeature.ImportType = ENUM_IMPORT_FROM.TXT_EXCEL_FILE Then

                            For Each wt As String In CSVFeature.TXT.Items

                                ' An item counts only if it has characters other than white space;
                                ' items such as "" and "   " leave hasTxt False, and if all items
                                ' are like that the function returns without writing.
                                If String.IsNullOrEmpty(wt.Trim) = False Then
                                    hasTxt = True
                                End If
                            Next

                            If hasTxt = False Then
                                Return Cmd
                            End If
                        End If

                        ' The comment objects returned by Schreibe_KommentarzeilenFürCSVFeature
                        ' are kept in CommentList on this instance; the third argument is passed
                        ' as Nothing.
                        Me.CommentList = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_KommentarzeilenFürCSVFeature(Cmd, CSVFeature, Nothing)

                    Case Else
                        '' NOP

                End Select

                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionComment()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function
#End Region

#Region "Schreibe_DimensionLocation()"
        ''' <summary>
        ''' Writes one begin, axes and end dimension group per entry of
        ''' QCSingleSortedByDimensionDictionary, starting directly behind Cmd. It returns the
        ''' incoming Cmd, not a dimension command, so the next writer relies on the insertion point,
        ''' which Schreibe_DimensionLocationFürIppDMS leaves behind the last end command.
        ''' </summary>
        Public Function Schreibe_DimensionIppDMS(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_DimensionLocationFürIppDMS")
            Try
                Trace.WriteLine(String.Format("{0}() : {1}", ClassName, CSVFeature.CSVFeatureName))

                Dim DebugInfo As String = CSVFeature.CSVFeatureName

                ' Both the IppDMS feature and its QCSingles must exist; otherwise nothing is
                ' written and Cmd comes back as it was.
                If CSVFeature.IppDmsFeature Is Nothing OrElse CSVFeature.IppDmsFeature.QCSingles Is Nothing Then
                    Return Cmd
                End If

                Dim localQCSingles As IppDMSServiceLibraryNS.IppDMSwh.QCSingles = CSVFeature.IppDmsFeature.QCSingles

                ' Checked after the IppDMS tests, so a Nothing Cmd raises only when there is
                ' something to write.
                If Cmd Is Nothing Then
                    Throw New Exception("Cmd Is Nothing - " & CSVFeature.CSVFeatureName)
                End If

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' The first group goes directly behind Cmd; each later group follows the end
                ' command of the group before it.
                Cmds.InsertionPointAfter(Cmd)

                ' mehrere QCSingles können eine Gruppe bilden, welche als eine zusammenhängende Dimensionskette abgebildet werden soll.
                If localQCSingles IsNot Nothing Then

                    If localQCSingles.QCSingleSortedByDimensionDictionary.Count > 0 Then
                        For Each DimensionQCSingle As KeyValuePair(Of String, List(Of IppDMSServiceLibraryNS.IppDMSwh.QCSingle)) In localQCSingles.QCSingleSortedByDimensionDictionary
                            ' An error inside one group is caught by
                            ' Schreibe_DimensionLocationFürIppDMS itself, so the loop continues
                            ' with the next dictionary entry.
                            Schreibe_DimensionLocationFürIppDMS(DimensionQCSingle, Cmds)
                        Next
                    End If

                    ' Kreisbohrungsbedingter Mittenversatz, wenn die max Tolerance Lage ungleich einer Bohrung in der Mitte ist.
                    If Not CSVFeature.IppDmsFeature.IsIPEHighestPoint Then
                    End If

                End If

                Schreibe_DimensionIppDMS = Cmd

                Trace.WriteLine(String.Format("{0}() : {1}", ClassName, DebugInfo))

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                ClassName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

        ''' <summary>
        ''' Writes one dimension group at the current insertion point of _cmds: a begin command, an
        ''' axis line per QCSingle in the entry's list, and an end command, leaving the insertion
        ''' point behind the end command.
        ''' </summary>
        Private Sub Schreibe_DimensionLocationFürIppDMS(ByVal _QCSinglesDirctionaryItem As KeyValuePair(Of String, List(Of IppDMSServiceLibraryNS.IppDMSwh.QCSingle)), ByVal _cmds As PCDLRN.Commands)
            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_DimensionLocationFürIppDMS")
            Try
                Trace.WriteLine(String.Format("{0}() : {1}", ClassName, CSVFeature.CSVFeatureName))

                Dim DimensionCmd As PCDLRN.DimensionCmd
                Dim Dimensionscmd As PCDLRN.Command
                Dim _Feat1Index As PCDLRN.Command

                ' The begin command is added where the caller left the insertion point, then
                ' stored as DIMENSION_START_LOCATION and added to DimensionCommand.
                Dimensionscmd = _cmds.Add(OBTYPE.BEGINDIMENSION, True)
                DimensionCmd = Dimensionscmd.DimensionCommand
                CM_DimensionCommand.DIMENSION_START_LOCATION = DimensionCmd

                Sub_AssignArm(Dimensionscmd, CSVFeature.ArmAssignment, False)

                DimensionCommand.Add(Dimensionscmd)

                Dim Zusatzzeichen As String = ""
                ' Zusatzzeichen keeps the non-digit characters of the ID the new begin command was
                ' given, in order; e.g. an ID "DIM12" gives "DIM" and "D1M2" gives "DM".
                For Each c As Char In Dimensionscmd.ID
                    If Not (Char.IsDigit(c)) Then
                        Zusatzzeichen = Zusatzzeichen & c
                    End If
                Next

                ' Feat1 is resolved in three steps: a command in _cmds whose ID is the CSV feature
                ' name supplies its ID, otherwise IDInAttachPP is used, otherwise the CSV feature
                ' name itself.
                _Feat1Index = _cmds.Item(CSVFeature.CSVFeatureName)
                If _Feat1Index IsNot Nothing Then
                    DimensionCmd.Feat1 = _Feat1Index.ID
                Else
                    If Not CSVFeature.IDInAttachPP Is Nothing Then
                        DimensionCmd.Feat1 = CSVFeature.IDInAttachPP
                    Else
                        DimensionCmd.Feat1 = CSVFeature.CSVFeatureName
                    End If
                End If

                Dim BackupCSVFeatureName As String = CSVFeature.CSVFeatureName

                ' _QCSinglesDirctionaryItem = DimensionName,  QCSingle.Value = Bezugsname und Toleranzwert
                Dim qcSingle As IppDMSServiceLibraryNS.IppDMSwh.QCSingle = _QCSinglesDirctionaryItem.Value.FirstOrDefault() ' zum Lesen der tolwerte

                ' Example: Zusatzzeichen "DIM", feature "P1" and dictionary key "A" give the ID
                ' "DIM_P1(A)"; with an empty Zusatzzeichen String.Join still puts the underscore
                ' in front, giving "_P1(A)".
                Dim s_withoutDigit As String = String.Join("_", Zusatzzeichen, BackupCSVFeatureName)
                Dim tmpQCSingleID As String = String.Format("{0}({1})", s_withoutDigit, _QCSinglesDirctionaryItem.Key)
                DimensionCmd.ID = tmpQCSingleID
                ' Graphical and textual analysis are switched off and the arrow multiplier set to
                ' 0 in all five dimension writers of this class.
                DimensionCmd.GraphicalAnalysis = False
                DimensionCmd.TextualAnalysis = False
                DimensionCmd.ArrowMultiplier = 0


                ' OuputCase selects the toggle of the comment attribute field: PRINTER 3,
                ' TEXT_FILE 4, BOTH 2, NONE 1; any other value leaves the toggle as the new
                ' command has it.
                Select Case Me.CSVSettings.OuputCase
                    Case oCSVSettings.ENUM_OUTPUT.PRINTER
                        Dimensionscmd.SetToggleString(idx:=3, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE) 'setzt die Kommentarkopie auf der Protokolleigenschaft des Dimensionsbefehl
                    Case oCSVSettings.ENUM_OUTPUT.TEXT_FILE
                        Dimensionscmd.SetToggleString(idx:=4, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.BOTH
                        Dimensionscmd.SetToggleString(idx:=2, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.NONE
                        Dimensionscmd.SetToggleString(idx:=1, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                End Select

                DimensionCmd.Units = PCDLRN.UNITTYPE.UT_MILLIMETER

                ' Dimensionscmd is threaded through the loop: each call inserts behind the command
                ' it receives and returns the new axis line, which becomes the anchor for the next
                ' QCSingle.
                For Each axisQCSingle As IppDMSServiceLibraryNS.IppDMSwh.QCSingle In _QCSinglesDirctionaryItem.Value

                    Dimensionscmd = Schreibe_DimensionAxisIppDMS(axisQCSingle, Dimensionscmd)

                Next


                ' Dimensionsendebefehl
                Dimensionscmd = _cmds.Add(OBTYPE.ENDDIMENSION, True)

                ' The end command closes the group at the insertion point the last axis write
                ' left, and is collected in DimensionCommand.
                DimensionCommand.Add(Dimensionscmd)

                ' The end command is found again by the Hi and Lo halves of its unique ID, and the
                ' insertion point goes behind it so the next group or command follows this one.
                Dim DimCmd As New Common.PCDWrapper.ClsUID(Dimensionscmd)
                Trace.WriteLine(String.Format("{0}() : {1}", ClassName, DimensionCmd.ID))

                Dimensionscmd = _cmds.FindByUniqueID(DimCmd.Hi, DimCmd.Lo)
                _cmds.InsertionPointAfter(Dimensionscmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, _
                               ClassName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Sub


        ''' <summary>
        ''' Writes a location dimension block behind Cmd for a CSV feature with TG or TOL: a begin
        ''' command, an axis line per tolerance and an end command. Returns the end command, which
        ''' also replaces the ByRef Cmd; after an exception the result is Nothing.
        ''' </summary>
        Public Function Schreibe_Dimension(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_Dimension")

            Try

                Trace.WriteLine(String.Format("{0} : {1}", ClassName, CSVFeature.CSVFeatureName))

                ' With neither TG nor TOL there is nothing to dimension, and Cmd comes back
                ' unchanged.
                If (CSVFeature.TG Is Nothing) AndAlso (CSVFeature.TOL Is Nothing) Then
                    Return Cmd
                End If

                If Cmd Is Nothing Then
                    Throw New Exception("Cmd Is Nothing - " & CSVFeature.CSVFeatureName)
                End If

                ' Lies auf welchem Feature sich die Dimension abspielt

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Dimensionsbegleit-Fadenkreuz wird davon abgeleitet
                Cmds.InsertionPointAfter(Cmd)

                ' Dimensionsbeginnbefehl
                Cmd = Cmds.Add(OBTYPE.BEGINDIMENSION, True)
                ' Only the begin command gets an arm assignment here; the end command and the axis
                ' lines are added without calling Sub_AssignArm.
                Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)

                ' Begin and end are both added first and kept as ClsUID; the code then returns to
                ' the begin command so that the axis lines written next land between the two.
                Dim BEGINDIMENSION As New Common.PCDWrapper.ClsUID(Cmd)

                ' Dimensionsendebefehl
                Cmd = Cmds.Add(OBTYPE.ENDDIMENSION, True)

                Dim ENDDIMENSION As New Common.PCDWrapper.ClsUID(Cmd)

                ' Wechsel zum Dimensionsbeginn-Befehl 
                Cmd = BEGINDIMENSION.FindCommandAndPositionCursorBehindIt

                Dim DimensionCmd As PCDLRN.DimensionCmd
                DimensionCmd = Cmd.DimensionCommand
                CM_DimensionCommand.DIMENSION_START_LOCATION = DimensionCmd

                DimensionCommand.Add(Cmd)

                ' Name des Referenzmerkmals, welches vor der Dimension erstellt worden sein sollte
                Dim R1 As String = Regex.Replace(Cmd.ID, "\d", String.Empty).Trim

                ' Feat1 follows the same three-step lookup as Schreibe_DimensionLocationFürIppDMS:
                ' existing command by CSV feature name, then IDInAttachPP, then the feature name.
                Dim Feat1 As PCDLRN.Command = Cmds.Item(CSVFeature.CSVFeatureName)
                If Feat1 IsNot Nothing Then
                    DimensionCmd.Feat1 = Feat1.ID
                Else
                    If Not CSVFeature.IDInAttachPP Is Nothing Then
                        DimensionCmd.Feat1 = CSVFeature.IDInAttachPP
                    Else
                        DimensionCmd.Feat1 = CSVFeature.CSVFeatureName
                    End If
                End If

                ' R1 is the begin ID with every digit removed and trimmed, so a begin ID "DIM12"
                ' and feature "P1" give the dimension ID "DIM_P1".
                DimensionCmd.ID = R1 & "_" & CSVFeature.CSVFeatureName

                DimensionCmd.GraphicalAnalysis = False
                DimensionCmd.TextualAnalysis = False
                DimensionCmd.ArrowMultiplier = 0

                Select Case Me.CSVSettings.OuputCase

                    Case oCSVSettings.ENUM_OUTPUT.PRINTER
                        Cmd.SetToggleString(idx:=3, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE) 'setzt die Kommentarkopie auf der Protokolleigenschaft des Dimensionsbefehl

                    Case oCSVSettings.ENUM_OUTPUT.TEXT_FILE
                        Cmd.SetToggleString(idx:=4, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)

                    Case oCSVSettings.ENUM_OUTPUT.BOTH
                        Cmd.SetToggleString(idx:=2, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)

                    Case oCSVSettings.ENUM_OUTPUT.NONE
                        Cmd.SetToggleString(idx:=1, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)

                End Select

                DimensionCmd.Units = PCDLRN.UNITTYPE.UT_MILLIMETER

                ' TG takes priority: each of its TolItems gets an axis line, and TOL is used only
                ' when TG is Nothing. Whatever Schreibe_DimensionAxis returns is added to
                ' DimensionCommand, including its input command when it added no line.
                If CSVFeature.TG IsNot Nothing Then
                    For Each Toleranz As CSV_TOL In CSVFeature.TG.TolItems
                        Cmd = Schreibe_DimensionAxis(Toleranz, Cmd)
                        DimensionCommand.Add(Cmd)
                    Next

                ElseIf CSVFeature.TOL IsNot Nothing Then
                    Cmd = Schreibe_DimensionAxis(CSVFeature.TOL, Cmd)
                    DimensionCommand.Add(Cmd)
                End If

                ' Dimensionsendebefehl
                Cmd = ENDDIMENSION.FindCommandAndPositionCursorBehindIt

                ' Cmd is the end command again here; it is redrawn and the insertion point goes
                ' behind it so the next write follows the whole block.
                Cmd.ReDraw()
                Cmds.InsertionPointAfter(Cmd)

                Schreibe_Dimension = Cmd

                Trace.WriteLine(String.Format("{0} : {1}", ClassName, DimensionCmd.ID))

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                ClassName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Writes a begin, T location and end block behind Cmd and returns the end command. Unlike
        ''' Schreibe_Dimension there is no TG/TOL precondition, no lookup of an existing Feat1
        ''' command and no arm assignment; without TOL the block has no axis line.
        ''' </summary>
        Public Function Schreibe_DimensionFürPAR(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            Try

                ' Lies auf welchem Feature sich die Dimension abspielt

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Dimensionsbegleit-Fadenkreuz wird davon abgeleitet
                Cmds.InsertionPointAfter(Cmd)

                ' Dimensionsbeginnbefehl
                Cmd = Cmds.Add(OBTYPE.BEGINDIMENSION, True)
                Dim DimensionCmd As PCDLRN.DimensionCmd = Cmd.DimensionCommand
                CM_DimensionCommand.DIMENSION_START_LOCATION = DimensionCmd

                DimensionCommand.Add(Cmd)

                ' Name des Referenzmerkmals, welches vor der Dimension erstellt worden sein sollte
                Dim Zusatzzeichen As String = ""
                ' Same digit stripping as R1 in Schreibe_Dimension, done character by character
                ' without Trim: the ID of the new begin command minus its digits.
                For Each c As Char In Cmd.ID
                    If Not (Char.IsDigit(c)) Then
                        Zusatzzeichen = Zusatzzeichen & c
                    End If
                Next

                ' 29.03.2016 Einbau um an DimFeat1 die Namensvorgabe I1 und an DimFeat2 die Namensvorgabe NameI1 anzuhängen
                '            um Linien unabhängig finden zu können

                If CSVFeature.IDInAttachPP IsNot Nothing Then
                    DimensionCmd.Feat1 = CSVFeature.IDInAttachPP
                Else
                    DimensionCmd.Feat1 = CSVFeature.CSVFeatureName
                End If

                ' Example: a begin ID "DIM5" and feature "P1" give "DIM_P1".
                DimensionCmd.ID = Zusatzzeichen & "_" & CSVFeature.CSVFeatureName

                DimensionCmd.GraphicalAnalysis = False 'Bei der vorher da gewesenen Einstellung True mußte der Import-Ablauf verändert werden, da ein beim Importieren in einen Nicht- " <> Type -> R1 "-Dimensionsendebefehl, der gesetzte Graphanal-Parameter aus dem R1-Raster gelöscht wird.
                DimensionCmd.TextualAnalysis = False
                DimensionCmd.ArrowMultiplier = 0

                Select Case Me.CSVSettings.OuputCase
                    Case oCSVSettings.ENUM_OUTPUT.PRINTER
                        Cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE) 'setzt die Kommentarkopie auf der Protokolleigenschaft des Dimensionsbefehl
                    Case oCSVSettings.ENUM_OUTPUT.TEXT_FILE
                        Cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.BOTH
                        Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.NONE
                        Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                End Select

                DimensionCmd.Units = PCDLRN.UNITTYPE.UT_MILLIMETER

                If Not CSVFeature.TOL Is Nothing Then
                    ' The T location is added at the insertion point, stored as
                    ' DIMENSION_T_LOCATION, and the insertion point then moves behind it so the
                    ' end command follows.
                    Cmd = Cmds.Add(OBTYPE.DIMENSIONTLOCATION, True)
                    CM_DimensionCommand.DIMENSION_T_LOCATION = Cmd.DimensionCommand

                    Dim TLocationCmd As PCDLRN.DimensionCmd = Cmd.DimensionCommand

                    ' Plus takes TOL.Upper and Minus the negated TOL.Lower; e.g. Upper 0.5 and
                    ' Lower -0.3 give plus 0.5 and minus 0.3.
                    TLocationCmd.Plus = CSVFeature.TOL.Upper
                    TLocationCmd.Minus = (-CSVFeature.TOL.Lower)

                    Cmds.InsertionPointAfter(Cmd)
                End If

                ' Dimensionsendebefehl
                Cmd = Cmds.Add(OBTYPE.ENDDIMENSION, True)

                ' Only the begin and end commands are collected in DimensionCommand; the T
                ' location is not.
                DimensionCommand.Add(Cmd)

                Cmds.InsertionPointAfter(Cmd)

                Schreibe_DimensionFürPAR = Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionFürPAR()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ' FRM (Profilmerkmal)
        '    Zusätzliche Benötigung der Dimension
        '    - mit Limitzeile (LCF=, SCF=, UCF= )
        '    + Messstrategie (Tip pref)          
        '    Dimension wird nur für T-Location benötigt                 
        Public Function Schreibe_ProfileDimensionsFürFRM(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            ' Writes a single PROFILEDIMENSION command behind Cmd, without a begin/end pair, and
            ' returns it through both the result and the ByRef Cmd; after an exception the result
            ' is Nothing.
            Dim PlusWert As String
            Dim MinusWert As String

            Try


                ' Lies auf welchem Feature sich die Dimension abspielt

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Dimensionsbegleit-Fadenkreuz wird davon abgeleitet
                Cmds.InsertionPointAfter(Cmd)

                ' Dimensionsbeginnbefehl
                Cmd = Cmds.Add(OBTYPE.PROFILEDIMENSION, True)
                ' The profile command carries its own dimension object; it is not added to
                ' DimensionCommand, and only CM_ProfileDimensionCommand refers to it afterwards.
                Dim DimensionCmd As PCDLRN.DimensionCmd = Cmd.DimensionCommand

                ' Name des Referenzmerkmals, welches vor der Dimension erstellt worden sein sollte
                Dim Zusatzzeichen As String = String.Empty
                For Each c As Char In Cmd.ID
                    If Not (Char.IsDigit(c)) Then
                        Zusatzzeichen = Zusatzzeichen & c
                    End If
                Next

                ' 29.03.2016 Einbau um an DimFeat1 die Namensvorgabe I1 und an DimFeat2 die Namensvorgabe NameI1 anzuhängen
                '            um Linien unabhängig finden zu können

                If CSVFeature.IDInAttachPP IsNot Nothing Then
                    DimensionCmd.Feat1 = CSVFeature.IDInAttachPP
                Else
                    DimensionCmd.Feat1 = CSVFeature.CSVFeatureName
                End If

                DimensionCmd.ID = Zusatzzeichen & "_" & CSVFeature.CSVFeatureName

                DimensionCmd.GraphicalAnalysis = False 'Bei der vorher da gewesenen Einstellung True mußte der Import-Ablauf verändert werden, da ein beim Importieren in einen Nicht- " <> Type -> R1 "-Dimensionsendebefehl, der gesetzte Graphanal-Parameter aus dem R1-Raster gelöscht wird.
                DimensionCmd.TextualAnalysis = False
                DimensionCmd.ArrowMultiplier = 0

                Select Case Me.CSVSettings.OuputCase
                    Case oCSVSettings.ENUM_OUTPUT.PRINTER
                        Cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE) 'setzt die Kommentarkopie auf der Protokolleigenschaft des Dimensionsbefehl
                    Case oCSVSettings.ENUM_OUTPUT.TEXT_FILE
                        Cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.BOTH
                        Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                    Case oCSVSettings.ENUM_OUTPUT.NONE
                        Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)
                End Select

                DimensionCmd.Units = PCDLRN.UNITTYPE.UT_MILLIMETER

                ' Dataset and transformation toggles are both set to 2 and the tolerance type text
                ' to "M" for every profile dimension written here.
                Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_DATA_DATASET)
                Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_TRANSFORMATION_TYPE)
                Cmd.PutText("M", PCDLRN.ENUM_FIELD_TYPES.FT_TYPE_OF_TOL)

                ' PlusWert is read from the lower tolerance value and MinusWert from the upper
                ' one, and the assignments below swap them back, so Plus receives the upper value
                ' and Minus the negated lower value. Example: formatted strings "-0.5" (lower) and
                ' "0.7" (upper) give plus 0.7 and minus 0.5; other formats use the fixed "-5.0"
                ' and "5.0", giving plus 5 and minus 5.
                If CSVFeature.CSVSettings.Firma = ENUM_COMPANIES.ENUM_FIAT Then
                    PlusWert = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue"), "3")
                    MinusWert = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue"), "3")
                Else
                    PlusWert = "-5.0"
                    MinusWert = "5.0"
                End If

                With Cmd.DimensionCommand
                    ' A missing value becomes "0", so an absent dictionary key produces a 0 limit
                    ' instead of a CDbl conversion error on an empty string.
                    If String.IsNullOrEmpty(PlusWert) Then
                        PlusWert = "0"
                    End If
                    If String.IsNullOrEmpty(MinusWert) Then
                        MinusWert = "0"
                    End If

                    .Plus = CDbl(MinusWert)
                    .Minus = -CDbl(PlusWert)
                End With

                ' CM_ProfileDimensionCommand is rebuilt from the new command on every call, so it
                ' always refers to the last profile dimension written by this instance.
                CM_ProfileDimensionCommand = New ChangeManager_ProfileDimensionCommand(Cmd)

                ' Dimensionsendebefehl
                Cmds.InsertionPointAfter(Cmd)

                Schreibe_ProfileDimensionsFürFRM = Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_ProfileDimensionsFürFRM()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        'RT
        '   Zusätzliche Benötigung der Dimension
        '    - Output none (!)
        '    - mit Limitzeile (LCA=0, SCA=0, UCA=2, LCR=0, UCR=0 ) 
        '    + Messstrategie (Tip post)                       
        '   Dimension wird nur für T-Location benötigt        
        Public Function Schreibe_RTDimensionToOutputNone(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            ' Writes an RT location block with fixed limits behind Cmd, always with no output
            ' selected, and returns the command that owns the begin dimension object.
            Try
                ' Lies auf welchem Feature sich die Dimension abspielt

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Dimensionsbegleit-Fadenkreuz wird davon abgeleitet
                Cmds.InsertionPointAfter(Cmd)

                ' Dimensionsbeginnbefehl
                Cmd = Cmds.Add(OBTYPE.BEGINDIMENSION, True)

                Dim DimensionCmd As PCDLRN.DimensionCmd = Cmd.DimensionCommand
                CM_DimensionCommand.DIMENSION_START_LOCATION = DimensionCmd

                DimensionCommand.Add(Cmd)

                ' Name des Referenzmerkmals, welches vor der Dimension erstellt worden sein sollte
                Dim Zusatzzeichen As String = ""
                For Each c As Char In Cmd.ID
                    If Not (Char.IsDigit(c)) Then
                        Zusatzzeichen = Zusatzzeichen & c
                    End If
                Next


                If CSVFeature.IDInAttachPP IsNot Nothing Then
                    DimensionCmd.Feat1 = CSVFeature.IDInAttachPP
                Else
                    DimensionCmd.Feat1 = CSVFeature.CSVFeatureName
                End If

                ' The ID is "RT_" plus the feature name, e.g. "RT_P1", rather than being derived
                ' from the begin command's ID as in the other blocks.
                DimensionCmd.ID = "RT_" & CSVFeature.CSVFeatureName

                DimensionCmd.GraphicalAnalysis = False 'Bei der vorher da gewesenen Einstellung True mußte der Import-Ablauf verändert werden, da ein beim Importieren in einen Nicht- " <> Type -> R1 "-Dimensionsendebefehl, der gesetzte Graphanal-Parameter aus dem R1-Raster gelöscht wird.
                DimensionCmd.TextualAnalysis = False
                DimensionCmd.ArrowMultiplier = 0

                ' Always uses toggle index 1 (no output), whatever CSVSettings.OuputCase says.
                Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE)

                DimensionCmd.Units = PCDLRN.UNITTYPE.UT_MILLIMETER

                ' With Type "3" and no AxisLetter set here, Schreibe_DimensionAxis takes its RT
                ' branch for any letter other than B, D or L; Upper "1" and Lower "-1" become plus
                ' 1 and minus 1.
                Dim singleTol As New CSV_TOL
                singleTol.Type = "3"
                singleTol.Upper = "1"
                singleTol.Lower = "-1"

                Cmd = Schreibe_DimensionAxis(singleTol, Cmd)
                DimensionCommand.Add(Cmd)

                ' Dimensionsendebefehl
                Cmd = Cmds.Add(OBTYPE.ENDDIMENSION, True)

                DimensionCommand.Add(Cmd)

                Cmds.InsertionPointAfter(Cmd)

                ' The begin command is returned, not the end command, although the insertion point
                ' now sits behind the end command.
                Schreibe_RTDimensionToOutputNone = DimensionCmd.Parent

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_RTDimensionToOutputNone()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Writes the measuring sequence for every bore in the collection, each through its own
        ''' writer instance. Returns Cmd unchanged when this feature has no NorralorAttributes or the
        ''' collection is Nothing.
        ''' </summary>
        Public Function Schreibe_MessbareZylinderbohrungen(ByRef Cmd As PCDLRN.Command, ByVal MessbareTieflochbohrungCollection As ICSVFeatures, ByVal AsyncBackgroundWorker As System.ComponentModel.BackgroundWorker) As PCDLRN.Command

            Dim ClassName As String = String.Empty

            Try
                ClassName = String.Format("{0} - {1}()", ConstClassName, "Schreibe_MessbareZylinderbohrungen")

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                If CSVFeature.NorralorAttributes Is Nothing OrElse MessbareTieflochbohrungCollection Is Nothing Then
                    Return Cmd
                End If

                ' Progress is reported only with a worker and more than one bore; Value is the
                ' 1-based position from IndexOf, so the third of five bores reports 3 with the
                ' text "3 von 5".
                Dim MyStatusBarInfo = New ClsStatusBarInfo
                MyStatusBarInfo.PGBMaximum = MessbareTieflochbohrungCollection.Count
                MyStatusBarInfo.ForProgressbar = ClsStatusBarInfo.ENUM_PROGRESSBAR.WRITEFEATURESTOMEMORYSTREAM
                MyStatusBarInfo.Visibility = Windows.Visibility.Visible

                Dim tmpClsWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature = Nothing

                For Each MesszylinderbohrungCollectionItem As ClsCSVFeature In MessbareTieflochbohrungCollection

                    If Not AsyncWorker Is Nothing Then
                        If MyStatusBarInfo.PGBMaximum > 1 Then
                            MyStatusBarInfo.Value = MessbareTieflochbohrungCollection.IndexOf(MesszylinderbohrungCollectionItem) + 1
                            MyStatusBarInfo.Text = String.Format(CultureInfo.CurrentCulture, "{0} von {1}", MyStatusBarInfo.Value, MyStatusBarInfo.PGBMaximum)
                            MyStatusBarInfo.Message = MesszylinderbohrungCollectionItem.ID
                            MyStatusBarInfo.AnyKindOfObject = MesszylinderbohrungCollectionItem
                            AsyncWorker.ReportProgress(MyStatusBarInfo.Value, MyStatusBarInfo)
                        End If
                    End If

                    ' A fresh writer per bore means its helper writers, CM_DimensionCommand and
                    ' cached arm state start new for every bore; the outer AsyncWorker is passed
                    ' on to it.
                    tmpClsWritePCDCommandsFromCSVFeature = New ClsWritePCDCommandsFromCSVFeature(MesszylinderbohrungCollectionItem, AsyncWorker)

                    ' A bore whose ID already names a command in the program is not measured
                    ' again; only its dimensions are written, and only when CreateDimensions is
                    ' set in the settings of this writer's own feature rather than the bore's.
                    If Not MesszylinderbohrungCollectionItem Is Nothing AndAlso Not Cmds.Item(MesszylinderbohrungCollectionItem.ID) Is Nothing Then
                        ' wenn der Rebuild ausgerufen wurde, dass ist sie bereits vorhanden und dann sollen nur
                        ' die Dimension erzeugt werden können.
                        If Me.CSVFeature.CSVSettings.CreateDimensions Then
                            Cmd = tmpClsWritePCDCommandsFromCSVFeature.SchreibeMerkmal.MessbareTieflochbohrungNorralor(Cmd)
                        End If

                    Else
                        ' Return values are ignored here, but Cmd is passed ByRef:
                        ' Schreibe_MoveCenterElementsitz replaces it with the new approach move,
                        ' so the auto feature and its dimensions are written behind that move.
                        tmpClsWritePCDCommandsFromCSVFeature.Schreibe_MOVE_CLEARP(Cmd)
                        tmpClsWritePCDCommandsFromCSVFeature.Schreibe_Taster(Cmd, _TipNummer:=2, _Bindex:=MesszylinderbohrungCollectionItem.CSVSettings.InkrementB)
                        ' Tip 2 with an avoidance distance of 10 computes the approach point from
                        ' NorralorAttributes.CorrespondentElementsitz of the bore.
                        tmpClsWritePCDCommandsFromCSVFeature.Schreibe_MoveCenterElementsitz(Cmd, _TipNummer:=2, _AvoidanceDistance:=10)

                        Cmd = tmpClsWritePCDCommandsFromCSVFeature.Schreibe_AutoFeature(Cmd)
                        Cmd = tmpClsWritePCDCommandsFromCSVFeature.SchreibeMerkmal.MessbareTieflochbohrungNorralor(Cmd)
                    End If

                Next

                ' A final report with value 0 hides the progress bar; it is sent whenever a worker
                ' exists, even when only one bore was processed and no progress was shown.
                If Not AsyncWorker Is Nothing Then
                    MyStatusBarInfo.Visibility = Windows.Visibility.Collapsed
                    AsyncWorker.ReportProgress(0, MyStatusBarInfo)
                End If

                Trace.WriteLine(ClassName & " :" & Cmd.ID)

                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Builds a constructed feature from all bores in the collection and names it with this
        ''' feature's ID; returns Cmd unchanged without NorralorAttributes or collection, and
        ''' Nothing after an exception.
        ''' </summary>
        Public Function Schreibe_Zylinderbohrung(ByRef Cmd As PCDLRN.Command, ByVal MessbareTieflochbohrungCollection As ICSVFeatures) As PCDLRN.Command

            Dim ClassName As String = String.Empty

            Try
                ClassName = String.Format("{0} - {1}()", ConstClassName, "Schreibe_Zylinderbohrung")

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                If CSVFeature.NorralorAttributes Is Nothing OrElse MessbareTieflochbohrungCollection Is Nothing Then
                    Return Cmd
                End If

                Cmds.InsertionPointAfter(Cmd)

                ' Anlegen Cylinderbohrungmerkmal
                Cmd = Cmds.Add(OBTYPE.FEATCMD, True)
                ' The new FEATCMD is added directly behind Cmd and marked.
                Cmd.Marked = True
                Dim FeatureCmd As PCDLRN.FeatCmd = Cmd.FeatureCommand

                ' Each bore's ID is added as an input feature, in collection order.
                For Each MessbareTieflochbohrungCollectionItem As ICSVFeature In MessbareTieflochbohrungCollection
                    FeatureCmd.AddInputFeat(MessbareTieflochbohrungCollectionItem.ID)
                Next
                ' The feature is built as a bounded 3D line with no best-fit math and evaluated
                ' explicitly before it receives this feature's ID.
                FeatureCmd.Line3D = True
                FeatureCmd.Bound = True
                FeatureCmd.BestFitMathType = PCDLRN.ENUM_BEST_FIT_MATH_TYPES.BEST_FIT_NONE
                FeatureCmd.Evaluate(PCDLRN.EVALUATION_TYPES.FET_EXPLICIT)
                FeatureCmd.ID = CSVFeature.ID

                Cmd.ReDraw()

                Trace.WriteLine(ClassName & " :" & Cmd.ID)

                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function


        ''' <summary>
        ''' Adds one auto or laser measurement feature for CSVFeature behind Cmd, fills its nominal
        ''' position, vectors, sizes, depth and format-specific probing settings, assigns the arm
        ''' and returns the new command, which also replaces the ByRef Cmd. Unsupported feature
        ''' types show an error box and return Nothing, as does any exception.
        ''' </summary>
        Public Function Schreibe_AutoFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_AutoFeature")

            Dim FunctionReturnValue As PCDLRN.Command = Nothing

            Try


                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' The four PointData objects are created through COM and reused as scratch values
                ' for several PutData calls, so each is set again just before the call that reads
                ' it.
                Dim PointPosition As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim VectorPosition As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim VectorPositionUnflipped As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim HoleAxisVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                ' IPDDefaults may be Nothing, in which case no per-type defaults are written
                ' further down.
                Dim IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults = CSVFeature.Parent.IPDDefaults

                Cmds.InsertionPointAfter(Cmd)

                ' The alignment name is the part of the current alignment ID before the first
                ' colon, e.g. "A1:X" gives "A1"; position and vector data use it, size data use an
                ' empty name.
                Dim tmpAlignmentName As String = Cmd.Parent.CurrentAlignment.ID.Split(":"c)(0)

                ' PCDFeatureFeatureType selects the command type, and a laser probe active at Cmd
                ' switches to the laser variant; measured types map onto their auto counterparts,
                ' e.g. MEASCYLINDERCMD becomes AUTOCYLINDERCMD and MEASCONECMD becomes
                ' AUTOCONECMD.
                Select Case CSVFeature.PCDFeatureFeatureType
                    Case OBTYPE.VECTORCMD, OBTYPE.MEASPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERSURFCMD, True)
                        Else
                            Select Case Me.CSVSettings.Firma

                                ' ENUM_FIAT picks a surface or vector point from
                                ' CSVSettings.PointType; every other format writes a surface
                                ' point.
                                Case ENUM_COMPANIES.ENUM_FIAT
                                    Select Case Me.CSVSettings.PointType
                                        Case oCSVSettings.ENUM_POINTTYP.SURFACEPOINT
                                            Cmd = Cmds.Add(OBTYPE.AUTOSURFCMD, True)
                                        Case oCSVSettings.ENUM_POINTTYP.VECTORPOINT
                                            Cmd = Cmds.Add(OBTYPE.VECTORCMD, True)
                                    End Select
                                Case Else
                                    Cmd = Cmds.Add(OBTYPE.AUTOSURFCMD, True)
                            End Select

                        End If

                    Case OBTYPE.MEASLINESEGCMD, OBTYPE.EDGEPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASEREDGECMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.MEASLINESEGCMD, True)
                        End If

                    Case OBTYPE.AUTOCIRCLECMD, OBTYPE.GAPPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCIRCCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCIRCLECMD, True)
                        End If

                    Case OBTYPE.AUTONOTCHCMD, OBTYPE.MEASNOTCHCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERNOTCHCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTONOTCHCMD, True)
                        End If

                    Case OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.MEASROUNDSLOTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERROUNDSLOTCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOROUNDSLOTCMD, True)
                        End If

                    Case OBTYPE.AUTOSQUARESLOTCMD, OBTYPE.MEASSQUARESLOTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERSQUARESLOTCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOSQUARESLOTCMD, True)
                        End If

                    Case OBTYPE.MEASCYLINDERCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCYLINDERCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCYLINDERCMD, True)
                        End If

                    Case OBTYPE.MEASCONECMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCONECMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCONECMD, True)
                        End If

                    Case Else
                        MessageBox.Show("Not yet supported : " & CSVFeature.CSVFeatureType, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' Exit Function leaves before the final Return, so the result is Nothing
                        ' and no command has been added.
                        Exit Function

                End Select

                ' The new command takes the CSV feature name as ID; the dimension writers look
                ' commands up by this name when filling Feat1.
                Cmd.ID = CSVFeature.CSVFeatureName

                Dim LanromexMeasureDevice As String = String.Empty
                If CSVFeature.MST IsNot Nothing Then
                    LanromexMeasureDevice = CSVFeature.MST.FindParamValueByRolename("LANROMEX_RMEAS")
                End If

                ' A LANROMEX_RMEAS value from the MST is copied into all three DAMEASURE fields. A
                ' TELRILIN_MEASURE_REF found further down replaces them with an expression.
                If Not String.IsNullOrEmpty(LanromexMeasureDevice) Then
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)
                End If

                Dim FeatureCommand As PCDLRN.FeatCmd = Cmd.FeatureCommand

                '        # Wechsel zum Auto Merkmal und eintrag der Sollwerte und der -position
                If Not (CSVFeature.IppDmsFeature Is Nothing) Then
                    ' The new command's unique ID is stored on the IppDMS feature, tying the
                    ' IppDMS data to the command written here.
                    CSVFeature.IppDmsFeature.UidPCDCommand = New Common.PCDWrapper.ClsUID(Cmd)

                    ' Without a nominal vector both vector objects keep the values they were
                    ' created with.
                    Dim VectorPos As IppDMSServiceLibraryNS.IppDmsNS.Vector3D = CSVFeature.IppDmsFeature.GetNominalVector

                    If VectorPos IsNot Nothing Then
                        VectorPosition.XYZ(VectorPos.x, VectorPos.y, VectorPos.z)
                        VectorPositionUnflipped.XYZ(VectorPos.x, VectorPos.y, VectorPos.z)
                    End If

                    If Not CSVFeature.IppDmsFeature.IPEGeometric Is Nothing Then
                        ' Only IppDMS features with IPEGeometric are flipped here, by negating the
                        ' unflipped vector; the CSV path below instead reads two separate triples,
                        ' I/J/K and IUnflipped/JUnflipped/KUnflipped.
                        If CSVFeature.IsMarkedForFlipVector Then
                            VectorPosition.XYZ(-VectorPositionUnflipped.X, -VectorPositionUnflipped.Y, -VectorPositionUnflipped.Z)
                        End If
                    End If

                Else
                    Select Case CSVFeature.CSVSettings.Firma
                        Case Else
                            ' The CSV strings go through CDbl, so an empty or non-numeric I, J or
                            ' K raises and ends in the catch with a Nothing result.
                            VectorPosition.XYZ(CDbl(CSVFeature.I), CDbl(CSVFeature.J), CDbl(CSVFeature.K))
                            VectorPositionUnflipped.XYZ(CDbl(CSVFeature.IUnflipped), CDbl(CSVFeature.JUnflipped), CDbl(CSVFeature.KUnflipped))

                    End Select
                End If

                ' FD_SNOM and FD_SVEC_I get the possibly flipped vector. FD_VVEC_I gets it only
                ' when LanromexIDAttributes force the RT approach direction, and the unflipped vector
                ' otherwise.
                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SNOM, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                ' Befehle zum Bewegung von einem Zusatztipp aus
                If (Not CSVFeature.LanromexIDAttributes Is Nothing) AndAlso (CSVFeature.LanromexIDAttributes.IsRTForcedToApproachDirection) Then
                    ' Vorgabe für Richtungsänderung und Bewegungsrichtung
                    FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                Else
                    FeatureCommand.PutData(VectorPositionUnflipped, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                End If

                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                ' Circle and slot command types also receive the surface vector in both
                ' FD_VECT_1_I and FD_VECT_2_I.
                Select Case Cmd.Type

                    Case OBTYPE.AUTOCIRCLECMD, OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.AUTOSQUARESLOTCMD, OBTYPE.GAPPTCMD, OBTYPE.MEASROUNDSLOTCMD, OBTYPE.MEASSQUARESLOTCMD
                        FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VECT_2_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VECT_1_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                End Select

                Select Case CSVFeature.CSVSettings.Firma

                    Case ENUM_COMPANIES.ENUM_LANROMEX
                        ' For ENUM_LANROMEX tasks "A" and "W", the report vector from
                        ' GetReportVectorFromCommandForLanromex replaces the FD_VVEC_I written above.
                        Select Case CSVFeature.MeasuringTask
                            Case "A", "W" ' Schreibe L1 und L2 aber noch nicht nach Lanromex
                                Dim tmpVector As New Math.WAI.Vektor3(VectorPosition.I, VectorPosition.J, VectorPosition.K)
                                Dim tmpVector2 As Math.WAI.Vektor3 = CSVFeature.GetReportVectorFromCommandForLanromex(Cmd) '27.02.2013
                                FeatureCommand.PutData(tmpVector2.ToPCDPointData, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            Case Else
                                '' NOP

                        End Select
                    Case Else
                        '' NOP

                End Select

                ' A hole axis from I1/J1/K1 is written only when all three strings are present,
                ' and "KPT" features skip it; it goes to FD_SVEC_J, FD_VECT_2_J and
                ' FD_ATYPE_CATYPE.
                If Not String.IsNullOrEmpty(CSVFeature.I1) AndAlso Not String.IsNullOrEmpty(CSVFeature.J1) _
                    AndAlso Not String.IsNullOrEmpty(CSVFeature.K1) Then
                    HoleAxisVector.XYZ(CDbl(CSVFeature.I1), CDbl(CSVFeature.J1), CDbl(CSVFeature.K1))

                    Select Case CSVFeature.CSVFeatureType
                        Case "KPT"
                            '' nop
                        Case Else
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SVEC_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VECT_2_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_ATYPE_CATYPE, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                    End Select

                End If

                If Not (CSVFeature.IppDmsFeature Is Nothing) Then

                    ' schreiben

                    Dim tmpIppDMSVector As IppDMSServiceLibraryNS.IppDmsNS.Vector3D
                    Dim tmpHoleAxis As Math.WAI.Vektor3

                    ' For IppDMS features, IPEGeometric.Orientation then overrides FD_ATYPE_CATYPE
                    ' and IPECutPoint.MainAxis2 overrides FD_SVEC_J and FD_VECT_2_J; both are
                    ' written after the CSV values, so they take precedence.
                    If (Not (CSVFeature.IppDmsFeature.IPEGeometric Is Nothing)) AndAlso (CSVFeature.IppDmsFeature.IPEGeometric.Orientation IsNot Nothing) Then

                        tmpIppDMSVector = CSVFeature.IppDmsFeature.IPEGeometric.Orientation
                        tmpHoleAxis = New Math.WAI.Vektor3(tmpIppDMSVector.x, tmpIppDMSVector.y, tmpIppDMSVector.z)

                        'Center Cylinder Hole = 4D Matching Hole Axis Vector
                        If tmpHoleAxis.Lenght > 0.5 Then
                            ' The length test keeps degenerate vectors out: an orientation of
                            ' (0,0,0) has length 0 and is skipped, while a unit vector has length
                            ' 1 and is written.
                            HoleAxisVector = tmpHoleAxis.ToPCDPointData
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_ATYPE_CATYPE, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                    End If

                    If (Not (CSVFeature.IppDmsFeature.IPECutPoint Is Nothing)) AndAlso (CSVFeature.IppDmsFeature.IPECutPoint.MainAxis2 IsNot Nothing) Then
                        'Center Hole Plane = 4D Matching Hole Axis Vector

                        tmpIppDMSVector = CSVFeature.IppDmsFeature.IPECutPoint.MainAxis2
                        tmpHoleAxis = New Math.WAI.Vektor3(tmpIppDMSVector.x, tmpIppDMSVector.y, tmpIppDMSVector.z)

                        If tmpHoleAxis.Lenght > 0.5 Then
                            HoleAxisVector = tmpHoleAxis.ToPCDPointData
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SVEC_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VECT_2_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                    End If

                End If


                ' The surface vector is reduced to the positive unit vector of the axis
                ' GetPCDLevelAxisForVW reports, so both PCD_Y_AXIS and PCD_Y_NEG_AXIS give
                ' (0,1,0); any other result leaves VectorPosition as it was before it goes to
                ' FD_SOMG.
                Select Case Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New Common.Math.WAI.Vektor3(VectorPosition.I, VectorPosition.J, VectorPosition.K), False)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_Y_NEG_AXIS
                        VectorPosition.XYZ(0, 1, 0)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_Z_NEG_AXIS
                        VectorPosition.XYZ(0, 0, 1)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_X_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_X_NEG_AXIS
                        VectorPosition.XYZ(1, 0, 0)

                End Select

                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SOMG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                ' Sizes are carried in the X component of HoleAxisVector with an empty alignment
                ' name. IppDMS features take their round, rectangular and oblong hole dimensions;
                ' CSV features take Var2 as FD_SLONG and Var1 as FD_RADIUS.
                Select Case Cmd.Type
                    Case OBTYPE.MEASLASERCIRCCMD, OBTYPE.MEASLASERROUNDSLOTCMD, OBTYPE.MEASLASERSQUARESLOTCMD, OBTYPE.AUTOCIRCLECMD, OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.AUTOSQUARESLOTCMD

                        If Not (CSVFeature.IppDmsFeature Is Nothing) Then
                            If Not (CSVFeature.IppDmsFeature.IPERoundHole Is Nothing) Then
                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERoundHole.Diameter, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                            ' A feature with more than one hole shape set gets each one written in
                            ' turn, so the last shape present decides FD_SLONG and FD_RADIUS.
                            If Not (CSVFeature.IppDmsFeature.IPERectangularHole Is Nothing) Then

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERectangularHole.Length, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERectangularHole.Width, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            End If

                            If Not (CSVFeature.IppDmsFeature.IPEOblongHole Is Nothing) Then

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPEOblongHole.Length, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPEOblongHole.Width, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            End If

                        Else
                            Dim tmpSlongTol As Double
                            If Not String.IsNullOrEmpty(CSVFeature.Var2) Then
                                tmpSlongTol = CDbl(CSVFeature.Var2)
                                HoleAxisVector.XYZ(tmpSlongTol, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                                HoleAxisVector.XYZ(CDbl(CSVFeature.Var1), 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                        End If

                    Case OBTYPE.AUTOCYLINDERCMD
                        If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                            HoleAxisVector.XYZ(CDbl(CSVFeature.Var1), 0, 0)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                        ' For a cylinder, FD_SLONG is negated only when
                        ' NorralorAttributes.EwiFeatureName is KZI1, so Var2 "25" is written as
                        ' -25.
                        If Not String.IsNullOrEmpty(CSVFeature.Var2) Then
                            Dim tmpSlongTol As Double
                            tmpSlongTol = CDbl(CSVFeature.Var2)
                            If Not Me.CSVFeature.NorralorAttributes Is Nothing Then
                                If Me.CSVFeature.NorralorAttributes.EwiFeatureName = oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.KZI1 Then   ' nur für Zylinder aus Bohrung (KZI1)
                                    tmpSlongTol = tmpSlongTol * -1
                                End If
                            End If

                            HoleAxisVector.XYZ(tmpSlongTol, 0, 0)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                        End If

                End Select

                ' Defaults are written per command type after the nominal data; notch, cone and
                ' laser cylinder commands have no entry here and get none.
                If Not IPDDefaults Is Nothing Then

                    Select Case Cmd.Type
                        Case OBTYPE.VECTORCMD
                            IPDDefaults.DefAutoVectorPoint.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOSURFCMD
                            IPDDefaults.DefAutoSurfacePoint.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOCIRCLECMD
                            IPDDefaults.DefAutoCircle.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOROUNDSLOTCMD
                            IPDDefaults.DefAutoRoundSlot.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOSQUARESLOTCMD
                            IPDDefaults.DefAutoSquareSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLINESEGCMD
                            IPDDefaults.DefAutoEdge.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOCYLINDERCMD
                            IPDDefaults.DefAutoCylinder.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERSURFCMD
                            IPDDefaults.DefLaserSurfacePoint.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERCIRCCMD
                            IPDDefaults.DefLaserCircle.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERROUNDSLOTCMD
                            IPDDefaults.DefLaserRoundSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERSQUARESLOTCMD
                            IPDDefaults.DefLaserSquareSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASEREDGECMD
                            IPDDefaults.DefLaserEdgePoint.Write_Defaults(Cmd)
                        Case Else

                    End Select

                End If

                ' GAPFEATURE AutoMove Distance speichern
                If CSVFeature.IsInReplaceByFeatureMode AndAlso FeatureCommand IsNot Nothing Then
                    ' AutoMoveDistance2 is set inside its own Try with an empty catch, so a
                    ' command that rejects it still gets the distance and the toggle.
                    FeatureCommand.AutoMoveDistance = CSVFeature.AutoMoveDistance
                    Try
                        FeatureCommand.AutoMoveDistance2 = CSVFeature.AutoMoveDistance2
                    Catch ex2 As Exception
                    End Try

                    ' The toggle index is AutoMoveType plus one, e.g. AutoMoveType 0 selects
                    ' toggle 1.
                    Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType) + 1, PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                End If


                FeatureCommand.StartAngle = 0
                FeatureCommand.DCCFindNomsMode = False

                Cmd.ReDraw()

                ' Thickness prefers the IppDMS MaterialThickness over the CSV Thick string; 0, a
                ' negative value or exactly 99.99 leave Depth and Thickness untouched. Example: a
                ' thickness of 3 gives Depth 1.5 and Thickness 3.
                Dim tmpThickness As Double = 0

                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        If (CSVFeature.IppDmsFeature IsNot Nothing) AndAlso (CSVFeature.IppDmsFeature.IPEGeometric IsNot Nothing) Then
                            tmpThickness = CSVFeature.IppDmsFeature.IPEGeometric.MaterialThickness
                        ElseIf Not String.IsNullOrEmpty(CSVFeature.Thick) Then
                            tmpThickness = CDbl(CSVFeature.Thick)
                        End If
                End Select

                If tmpThickness > 0 AndAlso tmpThickness <> 99.99 Then
                    FeatureCommand.Depth = tmpThickness / 2
                    FeatureCommand.Thickness = tmpThickness
                End If

                ' Flipped features select ENDSTATUS toggle 2, all others toggle 3.
                If (CSVFeature.IsMarkedForFlipVector = True) Then
                    Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_ENDSTATUS)
                Else
                    Cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FT_ENDSTATUS)
                End If

                Dim tmpPointAuto As New Common.Math.WAI.Point

                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        ' The X, Y and Z strings are converted with CDbl into the nominal
                        ' position.
                        PointPosition.XYZ(CDbl(CSVFeature.X), CDbl(CSVFeature.Y), CDbl(CSVFeature.Z))
                End Select


                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        ' Unflipped features write the position as plain nominal. Flipped features
                        ' write it into the non-transformed and unflipped datasets, then pass the
                        ' feature command to TargetCoordinatesForFromFeatureCommand and store its
                        ' result as unflipped-and-rotated, so that call comes after the two
                        ' writes.
                        If Not CSVFeature.IsMarkedForFlipVector Then
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        Else
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_NOMINAL_NON_TRANSFORMED, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_UNFLIPPED_COORDINATES, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            Dim tmpPPoint As PCDLRN.PointData = Math.WAI.Compute.TargetCoordinatesForFromFeatureCommand(FeatureCommand)
                            tmpPointAuto = New Math.WAI.Point(tmpPPoint)
                            FeatureCommand.PutData(tmpPointAuto.ToPCDPointData, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_UNFLIPPED_AND_ROTATED_COORDINATES, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                        End If
                End Select

                Select Case CSVFeature.CSVSettings.Firma

                    ' Probing settings from the MST apply only to ENUM_NORMAL, ENUM_TORDAVIK_ZC and
                    ' ENUM_FORDHE.
                    Case ENUM_COMPANIES.ENUM_NORMAL, ENUM_COMPANIES.ENUM_TORDAVIK_ZC, ENUM_COMPANIES.ENUM_FORDHE
                        ' wenn ein Messmittelsatz da ist kann dann auch gesucht werden

                        If Not CSVFeature.MST Is Nothing Then
                            ' PROBE COMPENSATION

                            Dim TELRILIN_OFFSET_PROBING_PT As String = CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                            ' TELRILIN_OFFSET_PROBING_PT replaces the half-thickness depth set above.
                            ' For strategy TELRILIN_CO the offset is negated and offset compensation is
                            ' switched on. Flipped features use Thickness minus the offset.
                            ' Example with offset "2" and thickness 3: TELRILIN_CO gives depth -2, or 5
                            ' when flipped. Any other strategy gives 2, or 1 when flipped.
                            If Not String.IsNullOrEmpty(TELRILIN_OFFSET_PROBING_PT) Then
                                Dim tmpOffset As Double = CDbl(TELRILIN_OFFSET_PROBING_PT)
                                Select Case CSVFeature.MST.StrategyName
                                    Case "TELRILIN_CO"
                                        ' Offset compensation toggle 1 is set only for the
                                        ' TELRILIN_CO strategy.
                                        Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_OFFSET_COMPENSATION)
                                        If CSVFeature.IsInReplaceByFeatureMode Then
                                            Dim xCmd As PCDLRN.FeatCmd = Cmd.FeatureCommand
                                            ' In replace mode this sets the auto-move toggle to
                                            ' AutoMoveType itself, replacing the AutoMoveType plus
                                            ' one set earlier, e.g. toggle 1 instead of 2 for
                                            ' AutoMoveType 1; the formats reaching this block are
                                            ' not touched again by the replace-mode block further
                                            ' down.
                                            Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType), PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                            Dim tmpToggleValue = Cmd.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D, 1)
                                            xCmd.AutoMoveDistance = CSVFeature.AutoMoveDistance
                                        End If

                                        tmpOffset = (-CDbl(TELRILIN_OFFSET_PROBING_PT))
                                    Case Else
                                        '' NOP

                                End Select

                                If CSVFeature.IsMarkedForFlipVector Then
                                    FeatureCommand.Depth = FeatureCommand.Thickness - tmpOffset
                                Else
                                    FeatureCommand.Depth = tmpOffset
                                End If

                            End If

                            ' MOVE REFERENCE

                            Dim TELRILIN_MEASURE_REF As String = CSVFeature.MST.FindParamValueByRolename("TELRILIN_MEASURE_REF")
                            ' TELRILIN_MEASURE_REF names another CSV feature of the same parent. Its
                            ' IDFullNameInPP becomes an expression in the three DAMEASURE fields
                            ' and third-axis positioning is set to toggle 3. A name that is not
                            ' found changes nothing.
                            If Not String.IsNullOrEmpty(TELRILIN_MEASURE_REF) Then
                                Dim tmpCSVFeatureName As String = TELRILIN_MEASURE_REF

                                ' Suche im aktuellen Dimensionskontext nach ReferenzMerkmalname
                                Dim tmpCSVFeature As ClsCSVFeature
                                tmpCSVFeature = Me.CSVFeature.Parent.FindCSVFeatureByName(tmpCSVFeatureName)

                                If Not tmpCSVFeature Is Nothing Then

                                    Dim DimXref As String = tmpCSVFeature.IDFullNameInPP
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)

                                    Cmd.SetToggleString(idx:=3, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_THIRD_AXIS_POSITIONING)

                                    Dim VWGMEAUSREF As String = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                                    VWGMEAUSREF = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                                    VWGMEAUSREF = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)
                                End If
                            End If

                            ' NORMTEIL

                            If Not CSVFeature.Normteil Is Nothing Then

                                ' The Normteil settings come last in this block, so they can
                                ' overwrite FD_RADIUS values written earlier from Var1 or from
                                ' IppDMS sizes.
                                Select Case CSVFeature.Normteil.Typ

                                    ' Threaded holes with VWMP "LE" write the thread diameter D to
                                    ' FD_RADIUS and MST.TELRILIN_OFFSET_PROBING_PT to FD_VSPAN;
                                    ' any other VWMP value writes nothing.
                                    Case NORMTEILTYP.Gewindebohrung
                                        Select Case CSVFeature.VWMP
                                            Case "LE"
                                                ' TELRILIN_DIAMETER
                                                If Not CSVFeature.Normteil.Gewinde Is Nothing Then
                                                    HoleAxisVector.XYZ(CSVFeature.Normteil.Gewinde.D, 0, 0)
                                                    FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                End If

                                                If CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT IsNot Nothing Then ' EZüW  40.00 (TELRILIN_OFFSET_PROBING_PT)
                                                    HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT), 0, 0)
                                                    FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                End If

                                            Case Else
                                                '' nop

                                        End Select

                                    Case NORMTEILTYP.Gewindestift
                                        Select Case CSVFeature.VWMP
                                            Case "LD"
                                                ' VSHE 
                                                If Not CSVFeature.Normteil.Gewindestift Is Nothing Then
                                                    With CSVFeature.Normteil.Gewindestift

                                                        ' Worked example: T 2 and probe radius 1.5 give
                                                        ' theoStiftpitch 4.5; with NumRows 3 tmpPitch is
                                                        ' 13.5; H 10 gives newseh 4.5; DA 12 and D 8 give
                                                        ' hroffset 5.
                                                        Dim tmpUA As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(Cmd)
                                                        Dim theoStiftpitch = .T + tmpUA + 1
                                                        Dim tmpPitch As Double = FeatureCommand.NumRows * theoStiftpitch

                                                        Dim hroffset As Double = (.DA - .D) / 2 + 3
                                                        Dim newseh = tmpPitch - .H + 1

                                                        ' The stud is set as an outer feature; D goes to
                                                        ' FD_RADIUS and theoStiftpitch to FD_VSPAN, while
                                                        ' newseh, hroffset and Pitch are written as text
                                                        ' produced by ToString in the current culture.
                                                        FeatureCommand.Inner = False

                                                        HoleAxisVector.XYZ(.D, 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                        HoleAxisVector.XYZ(theoStiftpitch, 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                                        Cmd.PutText(newseh.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_ZSPAN)
                                                        Cmd.PutText(hroffset.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_RADIUS)
                                                        Cmd.PutText(.Pitch.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_VDIM)


                                                        ' Auto-move toggle 1 and measure-task toggle 2
                                                        ' complete the stud setup.
                                                        Cmd.SetToggleString(idx:=1, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                                        Cmd.SetToggleString(idx:=2, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_MEASTASK_CODE)

                                                    End With
                                                End If
                                            Case Else
                                                '' NOP

                                        End Select

                                    Case NORMTEILTYP.Messgewinde
                                        ' Measuring threads are handled only when the MST
                                        ' parameters allow it; "LE" writes TELRILIN_DIAMETER to
                                        ' FD_RADIUS and the probing offset to FD_VSPAN, while "LD"
                                        ' and other values write nothing.
                                        If CSVFeature.IsMeasureableFromMSTParameters Then
                                            Select Case CSVFeature.VWMP
                                                Case "LE"
                                                    If CSVFeature.MST.TELRILIN_DIAMETER IsNot Nothing Then
                                                        HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_DIAMETER), 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                    End If
                                                    If CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT IsNot Nothing Then
                                                        HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT), 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                    End If

                                                Case "LD" ' A11-6004  Bohrung M10x1.5 Gewindetiefe 15mm M10 6H f/F3 D=10,0 (D=11,93) LD 

                                                Case Else
                                                    '' NOP

                                            End Select

                                        End If

                                    Case Else
                                        ' Any other Normteil type writes nothing and only stops an
                                        ' attached debugger.
                                        If Debugger.IsAttached Then Debugger.Break()

                                End Select

                            End If

                        End If

                End Select

                ' In replace mode, ENUM_NORRALOR and ENUM_FIAT set the auto-move type and distance
                ' once more, but only for a non-zero distance.
                If CSVFeature.IsInReplaceByFeatureMode Then

                    Select Case CSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.ENUM_NORRALOR, ENUM_COMPANIES.ENUM_FIAT
                            If CSVFeature.AutoMoveDistance <> 0 Then
                                Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType) + 1, PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                Cmd.FeatureCommand.AutoMoveDistance = CSVFeature.AutoMoveDistance
                            End If

                        Case Else
                            '' NOP

                    End Select

                End If

                ' Called with the default IsArmAssignmentUnconditioned False, so the global arm
                ' setting may override CSVFeature.ArmAssignment here as well.
                Call Sub_AssignArm(Cmd, CSVFeature.ArmAssignment)
                Cmd.ReDraw()

                Cmds.InsertionPointAfter(Cmd)

                ' The result is set only after every step has succeeded, so an exception returns
                ' Nothing even though the command was already added to the program.
                FunctionReturnValue = Cmd

                Trace.WriteLine(String.Format("{0} : {1}", ClassName, Cmd.ID))

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return FunctionReturnValue

        End Function

        ''' <summary>
        ''' Runs the same steps as Schreibe_AutoFeature, but starts from the list's CurrentCommand
        ''' instead of a passed command. The result is preset to that current command, so an
        ''' exception returns it rather than Nothing.
        ''' </summary>
        Public Function Schreibe_AutoFeatureTest(ByVal _Cmds As PCDLRN.Commands) As PCDLRN.Command

            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_AutoFeatureTest")

            Schreibe_AutoFeatureTest = _Cmds.CurrentCommand

            Try

                Dim Cmds As PCDLRN.Commands = _Cmds

                Dim PointPosition As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim VectorPosition As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim VectorPositionUnflipped As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim HoleAxisVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                Dim IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults = CSVFeature.Parent.IPDDefaults

                ' The new feature goes behind whatever command the list reports as current.
                Dim Cmd As PCDLRN.Command = Cmds.CurrentCommand

                Cmds.InsertionPointAfter(Cmd)

                Dim tmpAlignmentName As String = Cmd.Parent.CurrentAlignment.ID.Split(":"c)(0)

                Select Case CSVFeature.PCDFeatureFeatureType
                    Case OBTYPE.VECTORCMD, OBTYPE.MEASPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERSURFCMD, True)
                        Else
                            Select Case Me.CSVSettings.Firma

                                Case ENUM_COMPANIES.ENUM_FIAT
                                    Select Case Me.CSVSettings.PointType
                                        Case oCSVSettings.ENUM_POINTTYP.SURFACEPOINT
                                            Cmd = Cmds.Add(OBTYPE.AUTOSURFCMD, True)
                                        Case oCSVSettings.ENUM_POINTTYP.VECTORPOINT
                                            Cmd = Cmds.Add(OBTYPE.VECTORCMD, True)
                                    End Select
                                Case Else
                                    Cmd = Cmds.Add(OBTYPE.AUTOSURFCMD, True)
                            End Select

                        End If

                    Case OBTYPE.MEASLINESEGCMD, OBTYPE.EDGEPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASEREDGECMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.MEASLINESEGCMD, True)
                        End If

                    Case OBTYPE.AUTOCIRCLECMD, OBTYPE.GAPPTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCIRCCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCIRCLECMD, True)
                        End If

                    Case OBTYPE.AUTONOTCHCMD, OBTYPE.MEASNOTCHCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERNOTCHCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTONOTCHCMD, True)
                        End If

                    Case OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.MEASROUNDSLOTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERROUNDSLOTCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOROUNDSLOTCMD, True)
                        End If

                    Case OBTYPE.AUTOSQUARESLOTCMD, OBTYPE.MEASSQUARESLOTCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERSQUARESLOTCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOSQUARESLOTCMD, True)
                        End If

                    Case OBTYPE.MEASCYLINDERCMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCYLINDERCMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCYLINDERCMD, True)
                        End If

                    Case OBTYPE.MEASCONECMD
                        If VerifyIf.IsLaserProbeActive(Cmd) Then
                            Cmd = Cmds.Add(OBTYPE.MEASLASERCONECMD, True)
                        Else
                            Cmd = Cmds.Add(OBTYPE.AUTOCONECMD, True)
                        End If

                    Case Else
                        MessageBox.Show("Not yet supported : " & CSVFeature.CSVFeatureType, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' Here an unsupported type returns Nothing explicitly, overriding the
                        ' preset result.
                        Return Nothing

                End Select

                Cmd.ID = CSVFeature.CSVFeatureName

                Dim LanromexMeasureDevice As String = String.Empty
                If CSVFeature.MST IsNot Nothing Then
                    LanromexMeasureDevice = CSVFeature.MST.FindParamValueByRolename("LANROMEX_RMEAS")
                End If

                If Not String.IsNullOrEmpty(LanromexMeasureDevice) Then
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                    Cmd.PutText(LanromexMeasureDevice, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)
                End If

                Dim FeatureCommand As PCDLRN.FeatCmd = Cmd.FeatureCommand

                '        # Wechsel zum Auto Merkmal und eintrag der Sollwerte und der -position
                If Not (CSVFeature.IppDmsFeature Is Nothing) Then


                    ' As in Schreibe_AutoFeature, the IppDMS feature keeps the unique ID of the
                    ' new command.
                    CSVFeature.IppDmsFeature.UidPCDCommand = New Common.PCDWrapper.ClsUID(Cmd)

                    Dim VectorPos As IppDMSServiceLibraryNS.IppDmsNS.Vector3D = CSVFeature.IppDmsFeature.GetNominalVector

                    If VectorPos IsNot Nothing Then
                        VectorPosition.XYZ(VectorPos.x, VectorPos.y, VectorPos.z)
                        VectorPositionUnflipped.XYZ(VectorPos.x, VectorPos.y, VectorPos.z)
                    End If

                    If Not CSVFeature.IppDmsFeature.IPEGeometric Is Nothing Then
                        If CSVFeature.IsMarkedForFlipVector Then
                            VectorPosition.XYZ(-VectorPositionUnflipped.X, -VectorPositionUnflipped.Y, -VectorPositionUnflipped.Z)
                        End If
                    End If

                Else
                    Select Case CSVFeature.CSVSettings.Firma
                        Case Else
                            VectorPosition.XYZ(CDbl(CSVFeature.I), CDbl(CSVFeature.J), CDbl(CSVFeature.K))
                            VectorPositionUnflipped.XYZ(CDbl(CSVFeature.IUnflipped), CDbl(CSVFeature.JUnflipped), CDbl(CSVFeature.KUnflipped))

                    End Select
                End If

                ' The vector fields, their sources and their order match Schreibe_AutoFeature, so
                ' a change to one method's vector handling has to be made in both.
                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SNOM, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                ' Befehle zum Bewegung von einem Zusatztipp aus
                If (Not CSVFeature.LanromexIDAttributes Is Nothing) AndAlso (CSVFeature.LanromexIDAttributes.IsRTForcedToApproachDirection) Then
                    ' Vorgabe für Richtungsänderung und Bewegungsrichtung
                    FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                Else
                    FeatureCommand.PutData(VectorPositionUnflipped, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                End If

                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                Select Case Cmd.Type

                    Case OBTYPE.AUTOCIRCLECMD, OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.AUTOSQUARESLOTCMD, OBTYPE.GAPPTCMD, OBTYPE.MEASROUNDSLOTCMD, OBTYPE.MEASSQUARESLOTCMD
                        FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VECT_2_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_VECT_1_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                End Select

                Select Case CSVFeature.CSVSettings.Firma

                    Case ENUM_COMPANIES.ENUM_LANROMEX
                        Select Case CSVFeature.MeasuringTask
                            Case "A", "W" ' Schreibe L1 und L2 aber noch nicht nach Lanromex
                                Dim tmpVector As New Math.WAI.Vektor3(VectorPosition.I, VectorPosition.J, VectorPosition.K)
                                Dim tmpVector2 As Math.WAI.Vektor3 = CSVFeature.GetReportVectorFromCommandForLanromex(Cmd) '27.02.2013
                                FeatureCommand.PutData(tmpVector2.ToPCDPointData, PCDLRN.FDATA_TYPES.FD_VVEC_I, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            Case Else
                                '' NOP

                        End Select
                    Case Else
                        '' NOP

                End Select

                If Not String.IsNullOrEmpty(CSVFeature.I1) AndAlso Not String.IsNullOrEmpty(CSVFeature.J1) _
                    AndAlso Not String.IsNullOrEmpty(CSVFeature.K1) Then
                    HoleAxisVector.XYZ(CDbl(CSVFeature.I1), CDbl(CSVFeature.J1), CDbl(CSVFeature.K1))

                    Select Case CSVFeature.CSVFeatureType
                        Case "KPT"
                            '' nop
                        Case Else
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SVEC_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VECT_2_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_ATYPE_CATYPE, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                    End Select

                End If

                If Not (CSVFeature.IppDmsFeature Is Nothing) Then

                    ' schreiben

                    Dim tmpIppDMSVector As IppDMSServiceLibraryNS.IppDmsNS.Vector3D
                    Dim tmpHoleAxis As Math.WAI.Vektor3

                    If (Not (CSVFeature.IppDmsFeature.IPEGeometric Is Nothing)) AndAlso (CSVFeature.IppDmsFeature.IPEGeometric.Orientation IsNot Nothing) Then

                        tmpIppDMSVector = CSVFeature.IppDmsFeature.IPEGeometric.Orientation
                        tmpHoleAxis = New Math.WAI.Vektor3(tmpIppDMSVector.x, tmpIppDMSVector.y, tmpIppDMSVector.z)

                        'Center Cylinder Hole = 4D Matching Hole Axis Vector
                        If tmpHoleAxis.Lenght > 0.5 Then
                            HoleAxisVector = tmpHoleAxis.ToPCDPointData
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_ATYPE_CATYPE, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                    End If

                    If (Not (CSVFeature.IppDmsFeature.IPECutPoint Is Nothing)) AndAlso (CSVFeature.IppDmsFeature.IPECutPoint.MainAxis2 IsNot Nothing) Then
                        'Center Hole Plane = 4D Matching Hole Axis Vector

                        tmpIppDMSVector = CSVFeature.IppDmsFeature.IPECutPoint.MainAxis2
                        tmpHoleAxis = New Math.WAI.Vektor3(tmpIppDMSVector.x, tmpIppDMSVector.y, tmpIppDMSVector.z)

                        If tmpHoleAxis.Lenght > 0.5 Then
                            HoleAxisVector = tmpHoleAxis.ToPCDPointData
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SVEC_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VECT_2_J, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                    End If

                End If


                Select Case Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New Common.Math.WAI.Vektor3(VectorPosition.I, VectorPosition.J, VectorPosition.K), False)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_Y_NEG_AXIS
                        VectorPosition.XYZ(0, 1, 0)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_Z_NEG_AXIS
                        VectorPosition.XYZ(0, 0, 1)

                    Case PCDLRN.ENUM_AXIS_TYPE.PCD_X_AXIS, PCDLRN.ENUM_AXIS_TYPE.PCD_X_NEG_AXIS
                        VectorPosition.XYZ(1, 0, 0)

                End Select

                FeatureCommand.PutData(VectorPosition, PCDLRN.FDATA_TYPES.FD_SOMG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                Select Case Cmd.Type
                    Case OBTYPE.MEASLASERCIRCCMD, OBTYPE.MEASLASERROUNDSLOTCMD, OBTYPE.MEASLASERSQUARESLOTCMD, OBTYPE.AUTOCIRCLECMD, OBTYPE.AUTOROUNDSLOTCMD, OBTYPE.AUTOSQUARESLOTCMD

                        If Not (CSVFeature.IppDmsFeature Is Nothing) Then
                            If Not (CSVFeature.IppDmsFeature.IPERoundHole Is Nothing) Then
                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERoundHole.Diameter, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                            If Not (CSVFeature.IppDmsFeature.IPERectangularHole Is Nothing) Then

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERectangularHole.Length, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPERectangularHole.Width, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            End If

                            If Not (CSVFeature.IppDmsFeature.IPEOblongHole Is Nothing) Then

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPEOblongHole.Length, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                HoleAxisVector.XYZ(CSVFeature.IppDmsFeature.IPEOblongHole.Width, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                            End If

                        Else
                            Dim tmpSlongTol As Double
                            If Not String.IsNullOrEmpty(CSVFeature.Var2) Then
                                tmpSlongTol = CDbl(CSVFeature.Var2)
                                HoleAxisVector.XYZ(tmpSlongTol, 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                                HoleAxisVector.XYZ(CDbl(CSVFeature.Var1), 0, 0)
                                FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            End If

                        End If

                    Case OBTYPE.AUTOCYLINDERCMD
                        If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                            HoleAxisVector.XYZ(CDbl(CSVFeature.Var1), 0, 0)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        End If

                        If Not String.IsNullOrEmpty(CSVFeature.Var2) Then
                            Dim tmpSlongTol As Double
                            tmpSlongTol = CDbl(CSVFeature.Var2)
                            If Not Me.CSVFeature.NorralorAttributes Is Nothing Then
                                If Me.CSVFeature.NorralorAttributes.EwiFeatureName = oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.KZI1 Then   ' nur für Zylinder aus Bohrung (KZI1)
                                    tmpSlongTol = tmpSlongTol * -1
                                End If
                            End If

                            HoleAxisVector.XYZ(tmpSlongTol, 0, 0)
                            FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_SLONG, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                        End If

                End Select

                If Not IPDDefaults Is Nothing Then

                    Select Case Cmd.Type
                        Case OBTYPE.VECTORCMD
                            IPDDefaults.DefAutoVectorPoint.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOSURFCMD
                            IPDDefaults.DefAutoSurfacePoint.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOCIRCLECMD
                            IPDDefaults.DefAutoCircle.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOROUNDSLOTCMD
                            IPDDefaults.DefAutoRoundSlot.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOSQUARESLOTCMD
                            IPDDefaults.DefAutoSquareSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLINESEGCMD
                            IPDDefaults.DefAutoEdge.Write_Defaults(Cmd)
                        Case OBTYPE.AUTOCYLINDERCMD
                            IPDDefaults.DefAutoCylinder.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERSURFCMD
                            IPDDefaults.DefLaserSurfacePoint.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERCIRCCMD
                            IPDDefaults.DefLaserCircle.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERROUNDSLOTCMD
                            IPDDefaults.DefLaserRoundSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASERSQUARESLOTCMD
                            IPDDefaults.DefLaserSquareSlot.Write_Defaults(Cmd)
                        Case OBTYPE.MEASLASEREDGECMD
                            IPDDefaults.DefLaserEdgePoint.Write_Defaults(Cmd)
                        Case Else

                    End Select

                End If

                ' GAPFEATURE AutoMove Distance speichern
                If CSVFeature.IsInReplaceByFeatureMode AndAlso FeatureCommand IsNot Nothing Then
                    FeatureCommand.AutoMoveDistance = CSVFeature.AutoMoveDistance
                    Try
                        FeatureCommand.AutoMoveDistance2 = CSVFeature.AutoMoveDistance2
                    Catch ex2 As Exception
                    End Try

                    Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType) + 1, PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                End If


                FeatureCommand.StartAngle = 0
                FeatureCommand.DCCFindNomsMode = False

                Cmd.ReDraw()

                Dim tmpThickness As Double = 0

                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        If (CSVFeature.IppDmsFeature IsNot Nothing) AndAlso (CSVFeature.IppDmsFeature.IPEGeometric IsNot Nothing) Then
                            tmpThickness = CSVFeature.IppDmsFeature.IPEGeometric.MaterialThickness
                        ElseIf Not String.IsNullOrEmpty(CSVFeature.Thick) Then
                            tmpThickness = CDbl(CSVFeature.Thick)
                        End If
                End Select

                ' Example: Thick "4" gives Depth 2 and Thickness 4; a thickness of exactly 99.99
                ' leaves both fields untouched.
                If tmpThickness > 0 AndAlso tmpThickness <> 99.99 Then
                    FeatureCommand.Depth = tmpThickness / 2
                    FeatureCommand.Thickness = tmpThickness
                End If

                If (CSVFeature.IsMarkedForFlipVector = True) Then
                    Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FT_ENDSTATUS)
                Else
                    Cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FT_ENDSTATUS)
                End If

                Dim tmpPointAuto As New Common.Math.WAI.Point

                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        PointPosition.XYZ(CDbl(CSVFeature.X), CDbl(CSVFeature.Y), CDbl(CSVFeature.Z))
                End Select


                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                        If Not CSVFeature.IsMarkedForFlipVector Then
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                        Else
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_NOMINAL_NON_TRANSFORMED, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            FeatureCommand.PutData(PointPosition, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_UNFLIPPED_COORDINATES, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                            Dim tmpPPoint As PCDLRN.PointData = Math.WAI.Compute.TargetCoordinatesForFromFeatureCommand(FeatureCommand)
                            tmpPointAuto = New Math.WAI.Point(tmpPPoint)
                            FeatureCommand.PutData(tmpPointAuto.ToPCDPointData, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_UNFLIPPED_AND_ROTATED_COORDINATES, PCDLRN.FDATA_COORDSYS.LOC_CLARK, tmpAlignmentName, PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                        End If
                End Select

                Select Case CSVFeature.CSVSettings.Firma

                    Case ENUM_COMPANIES.ENUM_NORMAL, ENUM_COMPANIES.ENUM_TORDAVIK_ZC, ENUM_COMPANIES.ENUM_FORDHE
                        ' wenn ein Messmittelsatz da ist kann dann auch gesucht werden

                        If Not CSVFeature.MST Is Nothing Then
                            ' PROBE COMPENSATION

                            Dim TELRILIN_OFFSET_PROBING_PT As String = CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                            ' Example with offset "1.5" on a feature that is not flipped:
                            ' TELRILIN_CO gives Depth -1.5, any other strategy Depth 1.5.
                            If Not String.IsNullOrEmpty(TELRILIN_OFFSET_PROBING_PT) Then
                                Dim tmpOffset As Double = CDbl(TELRILIN_OFFSET_PROBING_PT)
                                Select Case CSVFeature.MST.StrategyName
                                    Case "TELRILIN_CO"
                                        Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_OFFSET_COMPENSATION)
                                        If CSVFeature.IsInReplaceByFeatureMode Then
                                            Dim xCmd As PCDLRN.FeatCmd = Cmd.FeatureCommand
                                            Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType), PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                            Dim tmpToggleValue = Cmd.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D, 1)
                                            xCmd.AutoMoveDistance = CSVFeature.AutoMoveDistance
                                        End If

                                        tmpOffset = (-CDbl(TELRILIN_OFFSET_PROBING_PT))
                                    Case Else
                                        '' NOP

                                End Select

                                If CSVFeature.IsMarkedForFlipVector Then
                                    FeatureCommand.Depth = FeatureCommand.Thickness - tmpOffset
                                Else
                                    FeatureCommand.Depth = tmpOffset
                                End If

                            End If

                            ' MOVE REFERENCE

                            Dim TELRILIN_MEASURE_REF As String = CSVFeature.MST.FindParamValueByRolename("TELRILIN_MEASURE_REF")
                            If Not String.IsNullOrEmpty(TELRILIN_MEASURE_REF) Then
                                Dim tmpCSVFeatureName As String = TELRILIN_MEASURE_REF

                                ' Suche im aktuellen Dimensionskontext nach ReferenzMerkmalname
                                Dim tmpCSVFeature As ClsCSVFeature
                                tmpCSVFeature = Me.CSVFeature.Parent.FindCSVFeatureByName(tmpCSVFeatureName)

                                If Not tmpCSVFeature Is Nothing Then

                                    Dim DimXref As String = tmpCSVFeature.IDFullNameInPP
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                                    Cmd.SetExpression(DimXref, PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)

                                    Cmd.SetToggleString(idx:=3, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_THIRD_AXIS_POSITIONING)

                                    Dim VWGMEAUSREF As String = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_1)
                                    VWGMEAUSREF = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_2)
                                    VWGMEAUSREF = Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_DAMEASURE_3)
                                End If
                            End If

                            ' NORMTEIL

                            If Not CSVFeature.Normteil Is Nothing Then

                                Select Case CSVFeature.Normteil.Typ

                                    Case NORMTEILTYP.Gewindebohrung
                                        Select Case CSVFeature.VWMP
                                            Case "LE"
                                                ' TELRILIN_DIAMETER
                                                If Not CSVFeature.Normteil.Gewinde Is Nothing Then
                                                    HoleAxisVector.XYZ(CSVFeature.Normteil.Gewinde.D, 0, 0)
                                                    FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                End If

                                                If CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT IsNot Nothing Then ' EZüW  40.00 (TELRILIN_OFFSET_PROBING_PT)
                                                    HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT), 0, 0)
                                                    FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                End If

                                            Case Else
                                                '' nop

                                        End Select

                                    Case NORMTEILTYP.Gewindestift
                                        Select Case CSVFeature.VWMP
                                            Case "LD"
                                                ' VSHE 
                                                If Not CSVFeature.Normteil.Gewindestift Is Nothing Then
                                                    With CSVFeature.Normteil.Gewindestift

                                                        Dim tmpUA As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(Cmd)
                                                        Dim theoStiftpitch = .T + tmpUA + 1
                                                        Dim tmpPitch As Double = FeatureCommand.NumRows * theoStiftpitch

                                                        ' Same stud geometry as in Schreibe_AutoFeature;
                                                        ' e.g. DA 10 and D 6 give hroffset 5.
                                                        Dim hroffset As Double = (.DA - .D) / 2 + 3
                                                        Dim newseh = tmpPitch - .H + 1

                                                        FeatureCommand.Inner = False

                                                        HoleAxisVector.XYZ(.D, 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                        HoleAxisVector.XYZ(theoStiftpitch, 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)

                                                        Cmd.PutText(newseh.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_ZSPAN)
                                                        Cmd.PutText(hroffset.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_RADIUS)
                                                        Cmd.PutText(.Pitch.ToString, PCDLRN.ENUM_FIELD_TYPES.FT_VDIM)


                                                        Cmd.SetToggleString(idx:=1, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                                        Cmd.SetToggleString(idx:=2, FieldType:=PCDLRN.ENUM_FIELD_TYPES.FT_MEASTASK_CODE)

                                                    End With
                                                End If
                                            Case Else
                                                '' NOP

                                        End Select

                                    Case NORMTEILTYP.Messgewinde
                                        If CSVFeature.IsMeasureableFromMSTParameters Then
                                            Select Case CSVFeature.VWMP
                                                Case "LE"
                                                    If CSVFeature.MST.TELRILIN_DIAMETER IsNot Nothing Then
                                                        HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_DIAMETER), 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_RADIUS, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                    End If
                                                    If CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT IsNot Nothing Then
                                                        HoleAxisVector.XYZ(CDbl(CSVFeature.MST.TELRILIN_OFFSET_PROBING_PT), 0, 0)
                                                        FeatureCommand.PutData(HoleAxisVector, PCDLRN.FDATA_TYPES.FD_VSPAN, PCDLRN.FDATA_DATASET.VP_NOMINAL, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
                                                    End If

                                                Case "LD" ' A11-6004  Bohrung M10x1.5 Gewindetiefe 15mm M10 6H f/F3 D=10,0 (D=11,93) LD 

                                                Case Else
                                                    '' NOP

                                            End Select

                                        End If

                                    Case Else
                                        If Debugger.IsAttached Then Debugger.Break()

                                End Select

                            End If

                        End If

                End Select

                ' The replace-mode auto-move for ENUM_NORRALOR and ENUM_FIAT follows the same rule
                ' as in Schreibe_AutoFeature, skipping a zero distance.
                If CSVFeature.IsInReplaceByFeatureMode Then

                    Select Case CSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.ENUM_NORRALOR, ENUM_COMPANIES.ENUM_FIAT
                            If CSVFeature.AutoMoveDistance <> 0 Then
                                Cmd.SetToggleString(CInt(CSVFeature.AutoMoveType) + 1, PCDLRN.ENUM_FIELD_TYPES.FT_AUTOMOVE_2D)
                                Cmd.FeatureCommand.AutoMoveDistance = CSVFeature.AutoMoveDistance
                            End If

                        Case Else
                            '' NOP

                    End Select

                End If

                Call Sub_AssignArm(Cmd, CSVFeature.ArmAssignment)
                Cmd.ReDraw()

                Cmds.InsertionPointAfter(Cmd)

                ' Unlike Schreibe_AutoFeature, the new command is returned directly from inside
                ' the Try.
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function


        ' Bohrmuster Bei einem Taster
        Public Function Schreibe_Taster(ByRef Cmd As PCDLRN.Command, ByVal _TipNummer As Integer, ByVal _Bindex As Double) As PCDLRN.Command

            ' No command is written on any path: the method only moves the insertion point behind
            ' Cmd and returns Cmd, so the chain position stays where it was.
            Dim ClassName As String = String.Empty

            Try
                ClassName = String.Format("{0} - {1}()", ConstClassName, "Schreibe_Taster")

                '01.10.2015 Hier ist nichts zu tun. Ein Taster wird erst eingesetzt wenn ein Bohrmuster vorhanden ist Tipp nunmehr Moveclearp

                Dim Cmds As PCDLRN.Commands = Cmd.Parent
                Dim tmpDim As Boolean = False

                If CSVFeature.CSVSettings.IsWriteTip OrElse tmpDim Then
                    Select Case CSVFeature.CSVSettings.Firma
                        Case Else
                    End Select
                End If

                Cmds.InsertionPointAfter(Cmd)

                Schreibe_Taster = Cmd
                Trace.WriteLine(ClassName & Cmd.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Adds a move to an approach point in front of the feature and returns it; the caller's
        ''' Cmd then refers to the move. In the following cases no move is written and Cmd is
        ''' returned as it was: the feature has no NorralorAttributes, _TipNummer is neither 1 nor 2,
        ''' or tip 2 lacks either arm offset or the correspondent seat.
        ''' </summary>
        Public Function Schreibe_MoveCenterElementsitz(ByRef Cmd As PCDLRN.Command, ByVal _TipNummer As Integer, ByVal _AvoidanceDistance As Decimal) As PCDLRN.Command

            Dim ClassName As String = String.Empty

            Try
                ClassName = String.Format("{0} - {1}()", ConstClassName, "Schreibe_MoveCenterElementsitz")

                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' TransformDataBack of the current alignment's MachineToPartMatrix is applied
                ' below to the arm tip offset and to the seat's unflipped vector.
                Dim Matrix As PCDLRN.DmisMatrix = Cmds.CurrentAlignment.AlignmentCommand.MachineToPartMatrix
                Dim tmpPoint As PCDLRN.PointData = Nothing
                Dim tmpP As Common.Math.WAI.Point = Nothing

                ' falls es ein Punkt ist
                CSVFeature.Point.ToLocalCoordinates(Cmd)
                CSVFeature.UnflippedVector.ToLocalCoordinates(Cmd)

                ' Tip 1 moves along the feature's unflipped vector: flipped features go
                ' _AvoidanceDistance against it, others go _AvoidanceDistance plus dVar2 along it.
                ' Example: point (100,0,0), vector (0,0,1), distance 10 and dVar2 5 give
                ' (100,0,15), or (100,0,-10) when flipped.
                If _TipNummer = 1 Then

                    If Not CSVFeature.NorralorAttributes Is Nothing Then
                        If CSVFeature.IsMarkedForFlipVector Then
                            tmpP = CSVFeature.Point - CSVFeature.UnflippedVector * _AvoidanceDistance
                        Else
                            tmpP = CSVFeature.Point + CSVFeature.UnflippedVector * (_AvoidanceDistance + CSVFeature.dVar2)
                        End If

                    Else
                        Return Cmd
                    End If

                ElseIf _TipNummer = 2 Then
                    ' 1. Taster ist Tief-Tief Taster

                    If Not CSVFeature.NorralorAttributes Is Nothing Then
                        Dim tmpVector = CSVFeature.Vector
                        Dim tmpP3 As Common.Math.WAI.Point = Nothing
                        ' The tip offset is OffsetArmPoint_T2A0B0 minus OffsetArmPoint_T1A0B0;
                        ' without both points tmpP3 stays Nothing and no move is written.
                        If Not CSVFeature.CSVSettings.OffsetArmPoint_T2A0B0 Is Nothing AndAlso Not CSVFeature.CSVSettings.OffsetArmPoint_T1A0B0 Is Nothing Then
                            tmpPoint = (CSVFeature.CSVSettings.OffsetArmPoint_T2A0B0 - CSVFeature.CSVSettings.OffsetArmPoint_T1A0B0).ToPCDPointData
                            Matrix.TransformDataBack(tmpPoint)
                            tmpP3 = New Common.Math.WAI.Point(tmpPoint)
                        End If

                        If Not tmpP3 Is Nothing AndAlso Not CSVFeature.NorralorAttributes.CorrespondentElementsitz Is Nothing Then

                            Dim tmpBefore = CSVFeature.NorralorAttributes.CorrespondentElementsitz
                            ' Both values shift the approach point away from the seat below:
                            ' tmpVector2 is subtracted, and CSVFeature.Vector is subtracted scaled
                            ' by tmpOffset.
                            Dim tmpVector2 As Math.WAI.Vektor3 = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(tmpP3.ToVector, tmpBefore.Vector)
                            Dim tmpOffset = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVectorToPlane(tmpP3.ToVector, tmpBefore.Vector, False).Lenght

                            Dim tmpPointB = tmpBefore.UnflippedVector.ToPCDPointData
                            Matrix.TransformDataBack(tmpPointB)
                            Dim tmpVectorB = New Common.Math.WAI.Vektor3(tmpPointB)

                            ' This rewrites IsMarkedForFlipVector on the correspondent seat
                            ' feature itself: the seat is marked flipped unless IstGegenläufig
                            ' reports its projected unflipped vector as opposed to (0,0,-1). The
                            ' new flag picks the branch below and stays on the seat for later
                            ' writers.
                            Dim tmpZAchse As Math.WAI.Vektor3 = New Math.WAI.Vektor3(0, 0, -1)
                            Dim tmpZAchsePrüfVector As Math.WAI.Vektor3 = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(tmpVectorB, tmpZAchse)
                            Dim tmpZAchseGegenläufig As Boolean = tmpZAchsePrüfVector.IstGegenläufig(tmpZAchse, 0)
                            If Not tmpZAchseGegenläufig Then
                                tmpBefore.IsMarkedForFlipVector = True
                            Else
                                tmpBefore.IsMarkedForFlipVector = False
                            End If

                            If tmpBefore.IsMarkedForFlipVector Then
                                ' Same rule as tip 1, applied to the seat's point, unflipped
                                ' vector and dVar2, then moved by the tip offset terms.
                                tmpP = tmpBefore.Point.ToLocalCoordinates(Cmd) - tmpBefore.UnflippedVector.ToLocalCoordinates(Cmd) * _AvoidanceDistance
                                tmpP = tmpP - tmpVector2.ToLocalCoordinates(Cmd) - CSVFeature.Vector.ToLocalCoordinates(Cmd) * tmpOffset
                            Else
                                tmpP = tmpBefore.Point.ToLocalCoordinates(Cmd) + tmpBefore.UnflippedVector.ToLocalCoordinates(Cmd) * (_AvoidanceDistance + tmpBefore.dVar2)
                                tmpP = tmpP - tmpVector2.ToLocalCoordinates(Cmd) - CSVFeature.Vector.ToLocalCoordinates(Cmd) * tmpOffset
                            End If

                        End If

                    Else
                        Return Cmd
                    End If

                End If

                ' tmpP is still Nothing for tip numbers other than 1 or 2 and when tip 2 lacks
                ' offsets or seat; the code then skips the move and only sets the insertion point
                ' behind Cmd.
                If Not tmpP Is Nothing Then

                    Cmds.InsertionPointAfter(Cmd)

                    ' The move is an SP_GPD_MOVE placed behind Cmd with XYZ at the approach point;
                    ' the ByRef Cmd now refers to it and the insertion point sits behind it.
                    Cmd = Cmds.Add(OBTYPE.SP_GPD_MOVE, True)
                    Dim MoveCmd As PCDLRN.MoveCmd = Cmd.MoveCommand

                    Dim _Tip = MoveCmd.OldTip
                    MoveCmd.XYZ = tmpP.ToPCDPointData

                    Cmds.InsertionPointAfter(Cmd)

                    Cmd.ReDraw()

                    Return Cmd
                End If

                Cmds.InsertionPointAfter(Cmd)

                Schreibe_MoveCenterElementsitz = Cmd

                Trace.WriteLine(ClassName & Cmd.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                               MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        Public Function Schreibe_MOVE_CLEARP(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

            ' Writes nothing: the method only moves the insertion point behind Cmd and returns
            ' Cmd.
            Dim ClassName As String = String.Empty

            Try
                ClassName = String.Format("{0} - {1}()", ConstClassName, "Schreibe_MOVE_CLEARP")

                '01.10.2015 Hier ist nichts zu tun. Ein Taster wird erst eingesetzt wenn ein Bohrmuster vorhanden ist
                Dim Cmds As PCDLRN.Commands = Cmd.Parent
                Dim tmpMod As Boolean = False
                Select Case CSVFeature.CSVSettings.Firma
                    Case Else
                End Select

                If Not CSVFeature.CSVSettings.IsWriteTip Then
                End If

                Cmds.InsertionPointAfter(Cmd)

                Schreibe_MOVE_CLEARP = Cmd

                Trace.WriteLine(ClassName & Cmd.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, ClassName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Assigns master, slave or both arms to curCmd and redraws it; returns True, or False
        ''' after an exception. Unless IsArmAssignmentUnconditioned or the global
        ''' m_IsArmAssignmentUnconditioned is set, a loaded m_AllCSVFeatures whose settings disallow
        ''' arm assignment during import replaces ArmAssignment with the global m_ArmAssignment.
        ''' </summary>
        Public Function Sub_AssignArm(ByRef curCmd As PCDLRN.Command, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, Optional ByVal IsArmAssignmentUnconditioned As Boolean = False) As Boolean

            Try
                Dim ActPrg As PCDLRN.PartProgram = curCmd.Parent.Parent
                Dim ActArm = ActPrg.CurrentArm
                Dim MaxArm = ActPrg.CurrentArm

                If Not IsArmAssignmentUnconditioned AndAlso Not Module_GlobalDeclarations.m_IsArmAssignmentUnconditioned Then
                    If Not Module_GlobalDeclarations.m_AllCSVFeatures Is Nothing Then
                        If Not Module_GlobalDeclarations.m_AllCSVFeatures.CSVSettings.IsAssignArmEnvironmentDuringImport Then
                            ArmAssignment = Module_GlobalDeclarations.m_ArmAssignment
                        End If
                    End If
                End If

                Dim Prg As PCDLRN.PartProgram = curCmd.Parent.Parent
                Dim ArmChanged As Boolean = False
                ' CurrentArm is changed only when the arm differs from the last one this instance
                ' set. Example: calls with MASTER, MASTER, SLAVE set CurrentArm to 1, leave it,
                ' then set it to 2.
                If i_ActArm <> ArmAssignment Then
                    i_ActArm = ArmAssignment
                    ArmChanged = True
                End If

                Select Case ArmAssignment
                    Case ENUM_ARMASSIGNMENT.ENUM_MASTER
                        If ArmChanged Then Prg.CurrentArm = 1
                        curCmd.SetMasterArm()

                    Case ENUM_ARMASSIGNMENT.ENUM_SLAVE
                        ' A slave assignment needs the program connected to the slave arm; when it
                        ' is not, master/slave mode is toggled and m_IsMultipleArm is set.
                        If Not ActPrg.ConnectedToSlave Then
                            ActPrg.ToggleMasterSlaveMode()
                            m_IsMultipleArm = True
                        End If

                        If ArmChanged Then Prg.CurrentArm = 2
                        curCmd.SetSlaveArm()

                    Case ENUM_ARMASSIGNMENT.ENUM_BOTH
                        ' For both arms CurrentArm is left as it is, although i_ActArm above still
                        ' records the value.
                        curCmd.SetBothArms()

                End Select

                curCmd.ReDraw()

                Return True

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Sub_AssignArm", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function


        ''' <summary>
        ''' Adds one axis line for a CSV tolerance after cmd and returns it. Type codes: "10" X,
        ''' "11" Y, "12" Z, "13" L, "1" RT. "3" gives D for AxisLetter B or D, L for L, and RT
        ''' otherwise. "4" gives D when LanromexIDAttributes.DirectionOfCheck is "D", or, without
        ''' LanromexIDAttributes, when AxisLetter is "D" or Nothing. "2" gives RT only for ENUM_BRADAZA
        ''' "BPT" features.
        ''' </summary>
        Private Function Schreibe_DimensionAxis(ByVal TOL As CSV_TOL, ByVal cmd As PCDLRN.Command) As PCDLRN.Command

            Try

                Dim Cmds As PCDLRN.Commands = cmd.Parent

                Cmds.InsertionPointAfter(cmd)
                ' PrevCmd lets the method tell whether a line was added: when no branch adds one,
                ' cmd is still PrevCmd, no tolerance is written and the input command comes back.
                Dim PrevCmd As PCDLRN.Command = cmd

                Select Case TOL.Type

                    Case "10" ' X
                        cmd = Cmds.Add(OBTYPE.DIMENSIONXLOCATION, True)
                        ' Each axis branch stores its dimension object in the matching
                        ' CM_DimensionCommand slot, so a second axis of the same kind replaces the
                        ' one stored before.
                        CM_DimensionCommand.DIMENSION_X_LOCATION = cmd.DimensionCommand

                    Case "11" ' Y
                        cmd = Cmds.Add(OBTYPE.DIMENSIONYLOCATION, True)
                        CM_DimensionCommand.DIMENSION_Y_LOCATION = cmd.DimensionCommand

                    Case "12" ' Z
                        cmd = Cmds.Add(OBTYPE.DIMENSIONZLOCATION, True)
                        CM_DimensionCommand.DIMENSION_Z_LOCATION = cmd.DimensionCommand

                    Case "3" ' Durchmesser
                        Select Case TOL.AxisLetter
                            Case "B", "D"
                                cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                                CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand
                            Case "L"
                                cmd = Cmds.Add(OBTYPE.DIMENSIONLLOCATION, True)
                                CM_DimensionCommand.DIMENSION_L_LOCATION = cmd.DimensionCommand
                            Case Else
                                cmd = Cmds.Add(OBTYPE.DIMENSIONRTLOCATION, True)
                                CM_DimensionCommand.DIMENSION_RT_LOCATION = cmd.DimensionCommand
                        End Select


                    Case "13"
                        cmd = Cmds.Add(OBTYPE.DIMENSIONLLOCATION, True)
                        CM_DimensionCommand.DIMENSION_L_LOCATION = cmd.DimensionCommand

                    Case "4"
                        If Not LanromexIDAttributes Is Nothing Then
                            Select Case (LanromexIDAttributes.DirectionOfCheck)

                                Case "D"
                                    cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                                    CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand
                                Case Else
                                    ''NOP            
                            End Select

                        Else
                            Select Case TOL.AxisLetter
                                Case "D"
                                    cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                                    CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand

                                Case Else
                                    ' Without LanromexIDAttributes, an AxisLetter of Nothing
                                    ' counts as D, while an empty string or another letter adds
                                    ' nothing.
                                    If TOL.AxisLetter Is Nothing Then
                                        cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                                        CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand
                                    End If

                            End Select
                        End If

                    Case "1"
                        cmd = Cmds.Add(OBTYPE.DIMENSIONRTLOCATION, True)
                        CM_DimensionCommand.DIMENSION_RT_LOCATION = cmd.DimensionCommand

                    Case "2"
                        Select Case CSVFeature.CSVSettings.Firma
                            Case ENUM_COMPANIES.ENUM_BRADAZA
                                Select Case CSVFeature.CSVFeatureType
                                    Case "BPT"
                                        cmd = Cmds.Add(OBTYPE.DIMENSIONRTLOCATION, True)
                                        CM_DimensionCommand.DIMENSION_RT_LOCATION = cmd.DimensionCommand
                                    Case Else
                                        '' nop

                                End Select

                            Case Else
                                ''NOP

                        End Select

                    Case Else
                        ' An unknown code shows a warning but does not stop the caller; the input
                        ' command is returned.
                        MessageBox.Show("Not yet supported TOL.Type: " & TOL.Type, "ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionAxis()", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End Select

                If cmd IsNot PrevCmd Then
                    With cmd.DimensionCommand
                        ' Plus takes Upper and Minus the negated Lower, e.g. Upper 0.3 and Lower
                        ' -0.2 give plus 0.3 and minus 0.2.
                        .Plus = TOL.Upper
                        .Minus = -TOL.Lower
                    End With
                End If

                ' The insertion point ends behind the returned command, new or input, so a
                ' following axis line or end command goes after it.
                Cmds.InsertionPointAfter(cmd)

                Schreibe_DimensionAxis = cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName,
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionAxis()",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)

            End Try

        End Function

        ''' <summary>
        ''' Builds the same format as Erstelle_TraceFieldValueNeu, from TOL.AxisLetter and
        ''' TOL.LanromexKFields.
        ''' </summary>
        Private Function Erstelle_TraceFieldValue(ByVal TOL As CSV_TOL) As String

            Erstelle_TraceFieldValue = Nothing

            Try
                Dim tmpResult As String = String.Empty
                Dim tmpKFields As New List(Of String)

                ' Without LanromexKFields the result is an empty string; with them it starts as
                ' AxisLetter plus "=", even when no K field has a value.
                If Not TOL.LanromexKFields Is Nothing Then

                    tmpResult = TOL.AxisLetter & "="

                    If Not String.IsNullOrEmpty(TOL.LanromexKFields.K2005.sValue) Then
                        tmpKFields.Add(TOL.LanromexKFields.K2005.sValue)
                    End If
                    If Not String.IsNullOrEmpty(TOL.LanromexKFields.K2006.sValue) Then
                        tmpKFields.Add(TOL.LanromexKFields.K2006.sValue)
                    End If
                    If Not String.IsNullOrEmpty(TOL.LanromexKFields.K2434.sValue) Then
                        tmpKFields.Add(TOL.LanromexKFields.K2434.sValue)
                    End If


                    ' The non-empty sValues are joined with ";" in the order K2005, K2006, K2434;
                    ' e.g. AxisLetter "D" with K2005 "1" and K2434 "2" gives "D=1;2".
                    If tmpKFields.Count > 0 Then

                        tmpResult = TOL.AxisLetter & "="

                        For i As Integer = 0 To tmpKFields.Count - 1
                            Dim Field As String = tmpKFields(i)

                            If i = 0 Then
                                tmpResult = tmpResult & Field
                            Else
                                tmpResult = tmpResult & ";" & Field
                            End If
                        Next

                    End If

                End If

                Erstelle_TraceFieldValue = tmpResult

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName,
                                "ClsWritePCDCommandsFromCSVFeature - Erstelle_TraceFieldValue()",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Builds AssignedToAxis plus "=" followed by the non-empty sValues of K2005, K2006 and
        ''' K2434 joined by ";"; a Nothing input gives an empty string, an exception gives Nothing.
        ''' </summary>
        Private Function Erstelle_TraceFieldValueNeu(ByVal KFieldsPerAxis As ClsKFieldsPerAxis) As String

            Erstelle_TraceFieldValueNeu = Nothing

            Try
                Dim tmpResult As String = String.Empty
                Dim tmpKFields As New List(Of String)

                If Not KFieldsPerAxis Is Nothing Then

                    tmpResult = KFieldsPerAxis.AssignedToAxis & "="

                    If Not String.IsNullOrEmpty(KFieldsPerAxis.K2005.sValue) Then
                        tmpKFields.Add(KFieldsPerAxis.K2005.sValue)
                    End If
                    If Not String.IsNullOrEmpty(KFieldsPerAxis.K2006.sValue) Then
                        tmpKFields.Add(KFieldsPerAxis.K2006.sValue)
                    End If
                    If Not String.IsNullOrEmpty(KFieldsPerAxis.K2434.sValue) Then
                        tmpKFields.Add(KFieldsPerAxis.K2434.sValue)
                    End If

                    ' Example: axis "Y" with only K2006 "7" gives "Y=7"; with no values set the
                    ' result stays "Y=".
                    If tmpKFields.Count > 0 Then

                        tmpResult = KFieldsPerAxis.AssignedToAxis & "="

                        For i As Integer = 0 To tmpKFields.Count - 1
                            Dim Field As String = tmpKFields(i)

                            If i = 0 Then
                                tmpResult = tmpResult & Field
                            Else
                                tmpResult = tmpResult & ";" & Field
                            End If
                        Next

                    End If

                End If

                Erstelle_TraceFieldValueNeu = tmpResult

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName,
                                "ClsWritePCDCommandsFromCSVFeature - Erstelle_TraceFieldValueNeu()",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            End Try

        End Function
#Region "IppDMS Helper"
        ''' <summary>
        ''' Adds one axis line for an IppDMS QCSingle behind cmd, chosen by the run-time type of its
        ''' Tolerance; the first match in the order profile, X, Y, Z, diameter, circularity,
        ''' distance decides.
        ''' </summary>
        Private Function Schreibe_DimensionAxisIppDMS(ByVal _QCSingle As IppDMSServiceLibraryNS.IppDMSwh.QCSingle, ByVal cmd As PCDLRN.Command) As PCDLRN.Command

            Try
                Dim Cmds As PCDLRN.Commands = cmd.Parent
                Cmds.InsertionPointAfter(cmd)
                Dim t As IppDMSServiceLibraryNS.IppDmsNS.Tolerance = _QCSingle.Tolerance
                Dim t_ProfileOfPoint As IppDMSServiceLibraryNS.IppDmsNS.Tol_ProfileOfPoint = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_ProfileOfPoint)
                ' Each matched type returns right after setting its limits, without ReDraw or
                ' moving the insertion point; the next call starts by moving the insertion point
                ' behind the command returned here.
                If t_ProfileOfPoint IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONRTLOCATION, True)
                    CM_DimensionCommand.DIMENSION_RT_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        .Plus = Convert.ToDouble(t_ProfileOfPoint.Criterion.UpperToleranceValue)
                        .Minus = -Convert.ToDouble(t_ProfileOfPoint.Criterion.LowerToleranceValue)
                    End With
                    Return cmd
                End If

                Dim t_AxisPos_X As IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_X = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_X)
                If t_AxisPos_X IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONXLOCATION, True)
                    CM_DimensionCommand.DIMENSION_X_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        .Plus = Convert.ToDouble(t_AxisPos_X.Criterion.UpperToleranceValue)
                        .Minus = -Convert.ToDouble(t_AxisPos_X.Criterion.LowerToleranceValue)
                    End With
                    Return cmd
                End If

                Dim t_AxisPos_Y As IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_Y = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_Y)
                If t_AxisPos_Y IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONYLOCATION, True)
                    CM_DimensionCommand.DIMENSION_Y_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        .Plus = Convert.ToDouble(t_AxisPos_Y.Criterion.UpperToleranceValue)
                        .Minus = -Convert.ToDouble(t_AxisPos_Y.Criterion.LowerToleranceValue)
                    End With
                    Return cmd
                End If

                Dim t_AxisPos_Z As IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_Z = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_AxisPos_Z)
                If t_AxisPos_Z IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONZLOCATION, True)
                    CM_DimensionCommand.DIMENSION_Z_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        .Plus = Convert.ToDouble(t_AxisPos_Z.Criterion.UpperToleranceValue)
                        .Minus = -Convert.ToDouble(t_AxisPos_Z.Criterion.LowerToleranceValue)
                    End With
                    Return cmd
                End If

                Dim t_Diameter As IppDMSServiceLibraryNS.IppDmsNS.Tol_Diameter = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_Diameter)
                If t_Diameter IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                    CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        .Plus = Convert.ToDouble(t_Diameter.Criterion.UpperToleranceValue)
                        .Minus = -Convert.ToDouble(t_Diameter.Criterion.LowerToleranceValue)
                    End With
                    Return cmd
                End If

                Dim t_Form As IppDMSServiceLibraryNS.IppDmsNS.Tol_Circularity = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_Circularity)
                If t_Form IsNot Nothing Then
                    cmd = Cmds.Add(OBTYPE.DIMENSIONROUNDNESSLOCATION, True)
                    CM_DimensionCommand.DIMENSION_ROUNDNESS_LOCATION = cmd.DimensionCommand
                    With cmd.DimensionCommand
                        ' Circularity has a single tolerance value, written as plus with minus 0.
                        .Plus = Convert.ToDouble(t_Form.Criterion.ToleranceValue)
                        .Minus = 0
                    End With
                    Return cmd
                End If

                Dim t_Distance As IppDMSServiceLibraryNS.IppDmsNS.Tol_Distance = TryCast(t, IppDMSServiceLibraryNS.IppDmsNS.Tol_Distance)
                If t_Distance IsNot Nothing Then
                    Dim DiamerLikeValue As Boolean = False
                    Dim LengthLikeValue As Boolean = False
                    Dim MainAxis2LikeValue As Boolean = False
                    ' Detail and Description are read independently and can set more than one
                    ' flag; each set flag adds its own line, and only the last one added (RT after
                    ' L after D) gets the limits. Example: Detail "Width" with Description
                    ' "MDM_TOL_LENGTH" adds a D and an L line and sets limits on the L line.
                    If _QCSingle.Detail IsNot Nothing AndAlso Not String.IsNullOrEmpty(_QCSingle.Detail) Then
                        Select Case _QCSingle.Detail
                            Case "Width"
                                DiamerLikeValue = True
                            Case "Length"
                                LengthLikeValue = True
                            Case "MainAxis"
                                MainAxis2LikeValue = True
                        End Select
                    End If
                    If _QCSingle.Description IsNot Nothing AndAlso Not String.IsNullOrEmpty(_QCSingle.Description) Then
                        Select Case _QCSingle.Description
                            Case "MDM_TOL_WIDTH"
                                DiamerLikeValue = True
                            Case "MDM_TOL_LENGTH"
                                LengthLikeValue = True
                            Case "MDM_TOL_B"
                                MainAxis2LikeValue = True
                        End Select
                    End If
                    If DiamerLikeValue Then
                        cmd = Cmds.Add(OBTYPE.DIMENSIONDLOCATION, True)
                        CM_DimensionCommand.DIMENSION_D_LOCATION = cmd.DimensionCommand
                    End If
                    If LengthLikeValue Then
                        cmd = Cmds.Add(OBTYPE.DIMENSIONLLOCATION, True)
                        CM_DimensionCommand.DIMENSION_L_LOCATION = cmd.DimensionCommand
                    End If
                    If MainAxis2LikeValue Then
                        cmd = Cmds.Add(OBTYPE.DIMENSIONRTLOCATION, True)
                        CM_DimensionCommand.DIMENSION_RT_LOCATION = cmd.DimensionCommand
                    End If
                    If DiamerLikeValue OrElse LengthLikeValue OrElse MainAxis2LikeValue Then
                        With cmd.DimensionCommand
                            .Plus = Convert.ToDouble(t_Distance.Criterion.UpperToleranceValue)
                            .Minus = -Convert.ToDouble(t_Distance.Criterion.LowerToleranceValue)
                        End With
                    End If
                    ' With no flag set, no line is added and the input cmd comes back unchanged.
                    Return cmd
                End If

                ' Reached only when the tolerance matches none of the types above; the input
                ' command is redrawn and returned with the insertion point behind it.
                cmd.ReDraw()
                Cmds.InsertionPointAfter(cmd)

                Schreibe_DimensionAxisIppDMS = cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                "ClsWritePCDCommandsFromCSVFeature - Schreibe_DimensionAxisIppDMS()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function
#End Region

    End Class


End Namespace
