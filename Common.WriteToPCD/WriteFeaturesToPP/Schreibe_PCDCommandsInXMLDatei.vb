' Writes measurement-program commands as XML through an XmlTextWriter. Most public methods emit
' one command, or a short fixed sequence of commands, as a Command element with Type and CTN
' attributes. Each command holds DataField elements that carry Description, Value, an optional
' Expression, DTN, Index and ToggleIndex. Three helpers at the end (XMLSchreibe_CommandStart,
' XMLSchreibe_DataField and XMLSchreibe_CommandEnd) build the elements, and the writers for
' alignments, comments, flow control, measured, auto, constructed and generic features and
' dimensions call them in a fixed order. The alignment writers read and update shared matrices and
' offsets, and they add a matrix block when My.Settings.bWriteAlignmentMatrix is set. Each method
' reports exceptions through GenericExeptionMessage instead of rethrowing them.
Imports System.Xml
Imports Common.Math
Imports Common.Math.WAI
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports PCDLRN
Imports System.Windows.Forms

Namespace WriteFeaturesToPP
''' <summary>
''' All members are Shared except XMLSchreibe_RecallWKSAlignment, XMLSchreibe_ID and
''' XMLSchreibe_Merkmal, which need an instance of the class. The writer m_XMLTextWriter and the
''' alignment state (m_CadToPartDMISMatrix, m_CurM2PKS, m_STARTM2PKS, m_OffsetXML, m_StartAlnCmd,
''' m_Prehit, m_TheoProbeRad, m_FeaturePCDLevelAxis) are not declared here and are reached by name.
''' Commands are written as a flat sequence of sibling elements. Pairs such as Group and Group End,
''' or Start Alignment and End Alignment, are matched by the order of calls, not by XML nesting.
''' </summary>
Public Class Schreibe_PCDCommandsInXMLDatei

#Region "Main cmds"
    ''' <summary>
    ''' Pairs X with 2, Y with 3 and Z with 1. The translate writers below put the same numbers into
    ''' ToggleIndex for XAXIS, YAXIS and ZAXIS.
    ''' </summary>
    Enum MyAxis
        XAXIS = 2
        YAXIS = 3
        ZAXIS = 1
    End Enum
    ''' <summary>
    ''' Uses the same number for each axis as MyAxis, so a value converted between the two enums
    ''' keeps its number.
    ''' </summary>
    Enum LocAxis
        XAXIS = 2
        YAXIS = 3
        ZAXIS = 1
    End Enum
    ''' <summary>
    ''' Numbers the three coordinate planes: XY is 1, YZ is 2 and ZX is 3.
    ''' </summary>
    Enum MyClosestAlignment
        XY = 1
        YZ = 2
        ZX = 3
    End Enum

    ''' <summary>
    ''' Writes a Group command with the group name in its Id field and Show Details set to NO with
    ''' ToggleIndex 1. The Command element is closed at once, so the group's members are not nested
    ''' inside it in the XML. They follow as sibling commands, and only a later call to
    ''' XMLSchreibe_GroupEnd marks where the group stops.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Group(ByRef w As XmlTextWriter, CurGroupId As String)
        Try
            XMLSchreibe_CommandStart(w, "Group", "752")
            XMLSchreibe_DataField(m_XMLTextWriter, "Id", CurGroupId, "2")
            XMLSchreibe_DataField(m_XMLTextWriter, "Show Details", "NO", "136", , "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Group")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Group End command that has no data fields. It must come after the matching
    ''' XMLSchreibe_Group and after every command that is meant to belong to that group, because the
    ''' pairing depends only on the order of the commands.
    ''' </summary>
    Public Shared Sub XMLSchreibe_GroupEnd(ByRef w As XmlTextWriter)

        Try
            XMLSchreibe_CommandStart(w, "Group End", "753")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Group")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an empty marked region for one CSV feature: a group holding two labels. For a feature
    ''' named P1 the sequence is Group P1_MTA_S, Label P1_CSV_S, Label P1_CSV_E, Group End. The
    ''' names come only from CSVFeatureName, so two features with the same name produce duplicate
    ''' group and label Ids.
    ''' </summary>
    Public Shared Sub XMLSchreibe_CSVInputLinesForFeature_XML(ByRef w As XmlTextWriter, curCSVFeature As ClsCSVFeature)
        Try
            XMLSchreibe_Group(w, curCSVFeature.CSVFeatureName & "_MTA_S")
            XMLSchreibe_Label(w, curCSVFeature.CSVFeatureName & "_CSV_S")
            XMLSchreibe_Label(w, curCSVFeature.CSVFeatureName & "_CSV_E")
            XMLSchreibe_GroupEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Label")
        End Try
    End Sub

    ''' <summary>
    ''' Works like the feature variant but uses the operation's Name and places the raw CSVInputLine
    ''' between the two labels as a non-report comment. For an operation named OP3 the sequence is
    ''' Group OP3_MTA_S, Label OP3_CSV_S, the comment, Label OP3_CSV_E, Group End.
    ''' </summary>
    Public Shared Sub XMLSchreibe_CSVInputLinesForOperation_XML(ByRef w As XmlTextWriter, curOPR As CSV_OPR)
        Try
            XMLSchreibe_Group(w, curOPR.Name & "_MTA_S")
            XMLSchreibe_Label(w, curOPR.Name & "_CSV_S")
            XMLSchreibe_KommentarNoReport_XML(w, curOPR.CSVInputLine)
            XMLSchreibe_Label(w, curOPR.Name & "_CSV_E")
            XMLSchreibe_GroupEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_CSVInputLinesForOperation_XML")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Comment command of type OPER (ToggleIndex 1), with Report, Full Screen and
    ''' Auto-Continue all set to NO and a Time Delay of 0. The Id is passed as an empty string, so
    ''' the element gets Value="". Passing Nothing would leave the Value attribute out altogether.
    ''' </summary>
    Public Shared Sub XMLSchreibe_KommentarOperator_XML(ByRef w As XmlTextWriter, curComment As String)
        Try
            XMLSchreibe_CommandStart(w, "Comment", "170")
            XMLSchreibe_DataField(m_XMLTextWriter, "Id", "", "2")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment Type", "OPER", "190", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment", curComment, "189")
            XMLSchreibe_DataField(m_XMLTextWriter, "Report", "NO", "165", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Full Screen", "NO", "185", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Auto-Continue", "NO", "450", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Time Delay", "0", "345")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_KommentarOperator_XML")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the short form of a Comment command: an empty Id, Comment Type REPT with ToggleIndex
    ''' 2, and the text. Unlike the operator form, it writes no Report, Full Screen, Auto-Continue
    ''' or delay fields.
    ''' </summary>
    Public Shared Sub XMLSchreibe_KommentarReport_XML(ByRef w As XmlTextWriter, curComment As String)
        Try
            XMLSchreibe_CommandStart(w, "Comment", "170")
            XMLSchreibe_DataField(m_XMLTextWriter, "Id", "", "2")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment Type", "REPT", "190", , "2")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment", curComment, "189")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_KommentarReport_XML")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Comment command of type $$ with ToggleIndex 4. The text goes in a field described
    ''' as "Comment Value" rather than "Comment". The empty Id is written through
    ''' XMLSchreibe_FeatureID, and Report is set to NO.
    ''' </summary>
    Public Shared Sub XMLSchreibe_KommentarNoReport_XML(ByRef w As XmlTextWriter, curComment As String)
        Try
            XMLSchreibe_CommandStart(w, "Comment", "170")
            XMLSchreibe_FeatureID(w, "")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment Type", "$$", "190", , "4")
            XMLSchreibe_DataField(m_XMLTextWriter, "Comment Value", curComment, "189")
            XMLSchreibe_DataField(m_XMLTextWriter, "Report", "NO", "165", , "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_KommentarNoReport_XML")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Move Point command in NORMAL learn mode with Coordinate Type PART. The three
    ''' coordinates are strings written as given, so the caller controls their format.
    ''' XMLSchreibe_BasicHitsForMeasuredFeature, for example, passes ten-decimal "F10" text.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Move(ByRef w As XmlTextWriter, ByVal sX As String, ByVal sY As String, ByVal sZ As String)
        Try
            XMLSchreibe_CommandStart(w, "Move Point", "150")
            XMLSchreibe_DataField(m_XMLTextWriter, "Learn Mode", "NORMAL", "232", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Coordinate Type", "PART", "39", , "1")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical X", sX, "7")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Y", sY, "8")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Z", sZ, "9")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Move")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Read Point command at (0,0,0). The same origin is used for the theoretical and
    ''' measured position, and the given vector for both theoretical and measured direction. It then
    ''' adds the feature Id and Coordinate Type CARTESIAN with ToggleIndex 1.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ReadPointAtOrigin(ByRef w As XmlTextWriter, curVector As Vektor3, sID As String)
        Try
            Dim curOrigin As WAI.Point = New WAI.Point(0, 0, 0)
            XMLSchreibe_CommandStart(w, "Read Point", "192")
            XMLSchreibe_TheoreticalXYZ(m_XMLTextWriter, curOrigin)
            XMLSchreibe_TheoreticalIJK(m_XMLTextWriter, curVector)
            XMLSchreibe_MeasuredXYZ(m_XMLTextWriter, curOrigin)
            XMLSchreibe_MeasuredIJK(m_XMLTextWriter, curVector)
            XMLSchreibe_FeatureID(m_XMLTextWriter, sID)
            XMLSchreibe_DataField(m_XMLTextWriter, "Coordinate Type", "CARTESIAN", "39", , "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ReadPointAtOrigin")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one Id field with DTN 2. An empty string gives Value="", while Nothing leaves the
    ''' Value attribute out.
    ''' </summary>
    Public Shared Sub XMLSchreibe_FeatureID(ByRef w As XmlTextWriter, sID As String)
        Try
            XMLSchreibe_DataField(w, "Id", sID, "2")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_FeatureID")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a complete alignment that shifts the origin by the given offsets. The order is fixed:
    ''' the shared matrices are updated first, then Start Alignment, three translate-offset commands
    ''' and End Alignment are written. The order matters because the matrix block inside Start
    ''' Alignment, when enabled, reads the values set just before it.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Ausrichtung_MitNullverschiebung(ByRef w As XmlTextWriter, sIdOfNewAln As String, Offset_X As String,
                                                Offset_Y As String, Offset_Z As String, sRefIDArr As String())
        Try
            ' CDbl parses with the current culture. A value that is not numeric throws here,
            ' before any shared state changes and before any XML is written.
            Dim CurOffset As Math.WAI.Point = New Math.WAI.Point(CDbl(Offset_X), CDbl(Offset_Y), CDbl(Offset_Z))
            Dim OFFSETxmls = New Math.WAI.Point()

            ' The CAD-to-part offset becomes the raw offset itself, not the transformed one.
            m_CadToPartDMISMatrix.Offset = CurOffset.ToPCDPointData
            ' This offset is remembered in m_OffsetXML. The later alignments written by
            ' XMLSchreibe_Ausrichtung_Translate_Offset and
            ' XMLSchreibe_Ausrichtung_NPInEinElementVerschieben pass the same value to their Start
            ' Alignment.
            m_OffsetXML = CurOffset
            ' The start matrix is read again from the start alignment command on each call, so the
            ' back-transform always starts from that matrix and never from an earlier shifted one.
            m_STARTM2PKS = m_StartAlnCmd.AlignmentCommand.MachineToPartMatrix
            ' The part offset is transformed back through the start machine-to-part matrix, and
            ' the result becomes the current matrix's offset. The Machine To Parts block then shows the
            ' shifted origin.
            OFFSETxmls = Transform_PointBackward_CADToPart(m_STARTM2PKS, CurOffset)
            ' This is set before Start Alignment is written, so the Machine To Parts block written
            ' there already carries the shifted offset.
            m_CurM2PKS.Offset = OFFSETxmls.ToPCDPointData
            ' m_OffsetXML equals CurOffset at this point, so the CAD To Parts block shows the same
            ' offset that was just parsed.
            Call XMLSchreibe_StartAlignment(w, sIdOfNewAln, sRefIDArr, m_OffsetXML)
            ' All three axes are written even when an offset is zero. This differs from
            ' XMLSchreibe_Ausrichtung_Translate_Offset, which skips axes given as "0".
            XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLX, Offset_X)
            XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLY, Offset_Y)
            XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLZ, Offset_Z)
            XMLSchreibe_EndAlignment(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_XML_Ausrichtung_MitNullverschiebung")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an alignment that translates by fixed offsets but leaves the shared matrices
    ''' unchanged. The optional matrix block shows whatever m_OffsetXML, m_CadToPartDMISMatrix and
    ''' m_CurM2PKS hold from earlier calls.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Ausrichtung_Translate_Offset(ByRef w As XmlTextWriter, sIdOfNewAln As String, Offset_X As String,
                                                      Offset_Y As String, Offset_Z As String, sRefIDArr As String())
        Try
            XMLSchreibe_StartAlignment(w, sIdOfNewAln, sRefIDArr, m_OffsetXML)
            ' Compares text, not numbers. "0" skips the X command, but "0.0" or "-0" still write a
            ' zero translation. If all three are "0", the alignment holds only Start Alignment and
            ' End Alignment.
            If Offset_X <> "0" Then
                XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLX, Offset_X)
            End If
            If Offset_Y <> "0" Then
                XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLY, Offset_Y)
            End If
            If Offset_Z <> "0" Then
                XMLSchreibe_TranslateOffsetAlignment(w, ENUM_AXIS_TYPE.OBJPLZ, Offset_Z)
            End If
            XMLSchreibe_EndAlignment(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Ausrichtung_Translate_Offset")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an ALIGNMENTS element holding two MATRIX elements, CAD To Parts and Machine To Parts.
    ''' Each has an OFFSET with X, Y, Z and PRIMARY, SECONDARY and TERTIARY axes with I, J, K. It is
    ''' called inside an open Start Alignment or Recall Alignment command, so the block becomes a
    ''' child of that command.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AlignmentMatrixes(ByRef w As XmlTextWriter, CADToPartOffset_XML As Point)
        Try
            With w
                .WriteStartElement("ALIGNMENTS")
                .WriteStartElement("MATRIX")
                .WriteAttributeString("Description", "CAD To Parts")
                .WriteStartElement("OFFSET")
                ' Double.ToString uses the current culture, so the decimal separator in these
                ' attributes follows the machine's settings.
                .WriteAttributeString("X", CADToPartOffset_XML.X.ToString)
                .WriteAttributeString("Y", CADToPartOffset_XML.Y.ToString)
                .WriteAttributeString("Z", CADToPartOffset_XML.Z.ToString)
                .WriteEndElement()
                .WriteStartElement("PRIMARY")
                ' The axes come from the shared m_CadToPartDMISMatrix, while the offset comes from
                ' the parameter. The two can therefore differ if the caller passes an offset other
                ' than the matrix's own.
                .WriteAttributeString("I", m_CadToPartDMISMatrix.PrimaryAxis.I.ToString)
                .WriteAttributeString("J", m_CadToPartDMISMatrix.PrimaryAxis.J.ToString)
                .WriteAttributeString("K", m_CadToPartDMISMatrix.PrimaryAxis.K.ToString)
                .WriteEndElement()
                .WriteStartElement("SECONDARY")
                .WriteAttributeString("I", m_CadToPartDMISMatrix.SecondaryAxis.I.ToString)
                .WriteAttributeString("J", m_CadToPartDMISMatrix.SecondaryAxis.J.ToString)
                .WriteAttributeString("K", m_CadToPartDMISMatrix.SecondaryAxis.K.ToString)
                .WriteEndElement()
                .WriteStartElement("TERTIARY")
                .WriteAttributeString("I", m_CadToPartDMISMatrix.TertiaryAxis.I.ToString)
                .WriteAttributeString("J", m_CadToPartDMISMatrix.TertiaryAxis.J.ToString)
                .WriteAttributeString("K", m_CadToPartDMISMatrix.TertiaryAxis.K.ToString)
                .WriteEndElement()
                .WriteEndElement()
                ' The second matrix takes its offset and all three axes from m_CurM2PKS, so it
                ' shows whatever offset XMLSchreibe_Ausrichtung_MitNullverschiebung or
                ' XMLSchreibe_RecallWKSAlignment last stored there.
                .WriteStartElement("MATRIX")
                .WriteAttributeString("Description", "Machine To Parts")
                .WriteStartElement("OFFSET")
                .WriteAttributeString("X", m_CurM2PKS.Offset.X.ToString)
                .WriteAttributeString("Y", m_CurM2PKS.Offset.Y.ToString)
                .WriteAttributeString("Z", m_CurM2PKS.Offset.Z.ToString)
                .WriteEndElement()
                .WriteStartElement("PRIMARY")
                .WriteAttributeString("I", m_CurM2PKS.PrimaryAxis.I.ToString)
                .WriteAttributeString("J", m_CurM2PKS.PrimaryAxis.J.ToString)
                .WriteAttributeString("K", m_CurM2PKS.PrimaryAxis.K.ToString)
                .WriteEndElement()
                .WriteStartElement("SECONDARY")
                .WriteAttributeString("I", m_CurM2PKS.SecondaryAxis.I.ToString)
                .WriteAttributeString("J", m_CurM2PKS.SecondaryAxis.J.ToString)
                .WriteAttributeString("K", m_CurM2PKS.SecondaryAxis.K.ToString)
                .WriteEndElement()
                .WriteStartElement("TERTIARY")
                .WriteAttributeString("I", m_CurM2PKS.TertiaryAxis.I.ToString)
                .WriteAttributeString("J", m_CurM2PKS.TertiaryAxis.J.ToString)
                .WriteAttributeString("K", m_CurM2PKS.TertiaryAxis.K.ToString)
                .WriteEndElement()
                .WriteEndElement()
                ' The three closes end TERTIARY, the Machine To Parts MATRIX and ALIGNMENTS, in
                ' that order, so the writer returns to the depth of the enclosing command.
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AlignmentMatrixes")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an alignment that moves the origin onto one feature by translating X, Y and Z to the
    ''' same feature Id, between Start Alignment and End Alignment. sRefIDArr is passed ByRef but is
    ''' only read here.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Ausrichtung_NPInEinElementVerschieben(ByRef w As XmlTextWriter, sIdOfNewAln As String, sIDOfFeature As String, ByRef sRefIDArr As String())
        Try

            XMLSchreibe_StartAlignment(w, sIdOfNewAln, sRefIDArr, m_OffsetXML)

            XMLSchreibe_TranslateAlignment(w, ENUM_AXIS_TYPE.OBJPLX, sIDOfFeature)
            XMLSchreibe_TranslateAlignment(w, ENUM_AXIS_TYPE.OBJPLY, sIDOfFeature)
            XMLSchreibe_TranslateAlignment(w, ENUM_AXIS_TYPE.OBJPLZ, sIDOfFeature)

            XMLSchreibe_EndAlignment(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Ausrichtung_NPInEinElementVerschieben")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the shared matrices to their starting state and writes a Recall Alignment of the
    ''' internal alignment WKS. Because it changes m_CadToPartDMISMatrix and m_CurM2PKS, every
    ''' matrix block written after it shows the reset values until another alignment writer changes
    ''' them.
    ''' </summary>
    Public Sub XMLSchreibe_RecallWKSAlignment(ByRef w As XmlTextWriter)
        Try
            ' Sets the CAD-to-part matrix to identity: zero offset and unit axes (1,0,0), (0,1,0)
            ' and (0,0,1).
            With m_CadToPartDMISMatrix
                .Offset = New Math.WAI.Point(0, 0, 0).ToPCDPointData
                .PrimaryAxis = New Math.WAI.Point(1, 0, 0).ToPCDPointData
                .SecondaryAxis = New Math.WAI.Point(0, 1, 0).ToPCDPointData
                .TertiaryAxis = New Math.WAI.Point(0, 0, 1).ToPCDPointData
            End With
            ' Drops any shifted offset stored by XMLSchreibe_Ausrichtung_MitNullverschiebung and
            ' takes the start alignment's matrix again.
            m_CurM2PKS = m_StartAlnCmd.AlignmentCommand.MachineToPartMatrix

            Call XMLSchreibe_CommandStart(w, "Recall Alignment", "10")
            ' INTERNAL with ToggleIndex 1 and an empty Filename recall the alignment by Id from
            ' the program itself.
            Call XMLSchreibe_DataField(w, "Internal/External", "INTERNAL", "150",, "1")
            Call XMLSchreibe_DataField(w, "Reference Id", "WKS", "3")
            Call XMLSchreibe_DataField(w, "Filename", "", "152")

            ' The offset was zeroed a few lines above, so this block always shows a CAD To Parts
            ' offset of (0,0,0).
            If My.Settings.bWriteAlignmentMatrix Then
                Dim ptCadToPartOffset As New Math.WAI.Point(m_CadToPartDMISMatrix.Offset.X, m_CadToPartDMISMatrix.Offset.Y, m_CadToPartDMISMatrix.Offset.Z)
                XMLSchreibe_AlignmentMatrixes(w, ptCadToPartOffset)
            End If
            ' Closing here, after the optional matrices, keeps the ALIGNMENTS block inside the
            ' Recall Alignment command.
            Call XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_RecallWKSAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Opens and closes a Start Alignment command with its Id, its reference Ids and Alignment List
    ''' YES (ToggleIndex 2). When the setting is on, it also writes the matrix block with the given
    ''' CAD-to-part offset. The transforms that belong to the alignment follow as sibling commands,
    ''' up to XMLSchreibe_EndAlignment.
    ''' </summary>
    Public Shared Sub XMLSchreibe_StartAlignment(ByRef w As XmlTextWriter, CurID As String, sRefIDArr As String(), CADToPartOffet_XML As Point)
        Try
            XMLSchreibe_CommandStart(w, "Start Alignment", "1")
            XMLSchreibe_DataField(w, "Id", CurID, "2")
            ' One reference is written as a plain field without Index. Two or more go in a
            ' DataArray with Index 1..n, so {"A","B"} gives A at index 1 and B at index 2. An
            ' empty array writes an empty DataArray.
            If sRefIDArr.Length = 1 Then
                XMLSchreibe_DataField(w, "Reference Id", sRefIDArr(0), "3")
            Else
                w.WriteStartElement("DataArray")
                For i As Integer = 0 To sRefIDArr.Length - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, "Reference Id", sRefIDArr(i), "3", (i + 1).ToString)
                Next
                w.WriteEndElement()
            End If

            XMLSchreibe_DataField(m_XMLTextWriter, "Alignment List", "YES", "153", , "2")
            ' The matrices are written before XMLSchreibe_CommandEnd, so they sit inside this
            ' command.
            If My.Settings.bWriteAlignmentMatrix Then
                XMLSchreibe_AlignmentMatrixes(w, CADToPartOffet_XML)
            End If
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_StartAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes End Alignment (CTN 19) directly instead of through the helpers, but in the same form:
    ''' an XML comment, then a Command element with no fields, closed at once.
    ''' </summary>
    Public Shared Sub XMLSchreibe_EndAlignment(ByRef w As XmlTextWriter)
        Try
            With w
                .WriteComment("End Alignment")
                .WriteStartElement("Command")
                .WriteAttributeString("Type", "End Alignment")
                .WriteAttributeString("CTN", "19")
                .WriteEndElement()
            End With

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_EndAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Translate Offset Alignment along one axis by a fixed offset. The sign of the axis
    ''' is ignored: OBJPLX and OBJMINX both give XAXIS, and the direction comes only from the sign
    ''' inside CurOffset.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TranslateOffsetAlignment(ByRef w As XmlTextWriter, CurAxis As ENUM_AXIS_TYPE, CurOffset As String)
        Try

            Dim sAchse As String = String.Empty
            Dim sDescriptionAchse As String = String.Empty
            ' Unsigned axes use ToggleIndex 2 for X, 3 for Y and 1 for Z, the same numbers as
            ' MyAxis. Any other enum value leaves both strings empty, so the Axis field is written
            ' with empty Value and ToggleIndex attributes.
            Select Case CurAxis
                Case ENUM_AXIS_TYPE.OBJPLX, ENUM_AXIS_TYPE.OBJMINX
                    sAchse = "XAXIS"
                    sDescriptionAchse = "2"
                Case ENUM_AXIS_TYPE.OBJPLY, ENUM_AXIS_TYPE.OBJMINY
                    sAchse = "YAXIS"
                    sDescriptionAchse = "3"
                Case ENUM_AXIS_TYPE.OBJPLZ, ENUM_AXIS_TYPE.OBJMINZ
                    sAchse = "ZAXIS"
                    sDescriptionAchse = "1"

            End Select

            Call XMLSchreibe_CommandStart(w, "Translate Offset Alignment", "5")
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Axis", sAchse, "132",, sDescriptionAchse)
            ' The offset text is written as given, with no parsing or reformatting.
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Offset", CurOffset, "74")
            Call XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TranslateOffsetAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Translate Alignment that moves the origin along one axis onto the feature sFeatID.
    ''' The axis mapping and its fallback to empty strings match
    ''' XMLSchreibe_TranslateOffsetAlignment.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TranslateAlignment(ByRef w As XmlTextWriter, CurAxis As ENUM_AXIS_TYPE, sFeatID As String)
        Try
            Dim sAchse As String = String.Empty
            Dim sDescriptionAchse As String = String.Empty
            Select Case CurAxis
                Case ENUM_AXIS_TYPE.OBJPLX, ENUM_AXIS_TYPE.OBJMINX
                    sAchse = "XAXIS"
                    sDescriptionAchse = "2"
                Case ENUM_AXIS_TYPE.OBJPLY, ENUM_AXIS_TYPE.OBJMINY
                    sAchse = "YAXIS"
                    sDescriptionAchse = "3"
                Case ENUM_AXIS_TYPE.OBJPLZ, ENUM_AXIS_TYPE.OBJMINZ
                    sAchse = "ZAXIS"
                    sDescriptionAchse = "1"

            End Select

            Call XMLSchreibe_CommandStart(w, "Translate Alignment", "4")
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Axis", sAchse, "132",, sDescriptionAchse)
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Reference Id", sFeatID, "3")
            Call XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TranslateAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Rotate Alignment that turns the axis CurAxis about curRotateAboutAxis, oriented by
    ''' the feature sFeatID. Unlike the translate writers, it keeps the sign of each axis.
    ''' </summary>
    Public Shared Sub XMLSchreibe_RotateAlignment(ByRef w As XmlTextWriter, CurAxis As ENUM_AXIS_TYPE, _
                curRotateAboutAxis As ENUM_AXIS_TYPE, sFeatID As String)
        Try
            Dim sAchseMain As String = String.Empty
            Dim sDescriptionAchseMain As String = String.Empty
            ' The signed-axis table used throughout this class: ZPLUS 1, XPLUS 2, YPLUS 3, ZMINUS
            ' 4, XMINUS 5, YMINUS 6. A value outside these six leaves the name and ToggleIndex
            ' empty.
            Select Case CurAxis
                Case ENUM_AXIS_TYPE.OBJMINX
                    sAchseMain = "XMINUS"
                    sDescriptionAchseMain = "5"
                Case ENUM_AXIS_TYPE.OBJPLX
                    sAchseMain = "XPLUS"
                    sDescriptionAchseMain = "2"
                Case ENUM_AXIS_TYPE.OBJMINY
                    sAchseMain = "YMINUS"
                    sDescriptionAchseMain = "6"
                Case ENUM_AXIS_TYPE.OBJPLY
                    sAchseMain = "YPLUS"
                    sDescriptionAchseMain = "3"
                Case ENUM_AXIS_TYPE.OBJMINZ
                    sAchseMain = "ZMINUS"
                    sDescriptionAchseMain = "4"
                Case ENUM_AXIS_TYPE.OBJPLZ
                    sAchseMain = "ZPLUS"
                    sDescriptionAchseMain = "1"
            End Select

            Dim sAchseOrtho As String = String.Empty
            Dim sDescriptionAchseOrtho As String = String.Empty
            Select Case curRotateAboutAxis
                Case ENUM_AXIS_TYPE.OBJMINX
                    sAchseOrtho = "XMINUS"
                    sDescriptionAchseOrtho = "5"
                Case ENUM_AXIS_TYPE.OBJPLX
                    sAchseOrtho = "XPLUS"
                    sDescriptionAchseOrtho = "2"
                Case ENUM_AXIS_TYPE.OBJMINY
                    sAchseOrtho = "YMINUS"
                    sDescriptionAchseOrtho = "6"
                Case ENUM_AXIS_TYPE.OBJPLY
                    sAchseOrtho = "YPLUS"
                    sDescriptionAchseOrtho = "3"
                Case ENUM_AXIS_TYPE.OBJMINZ
                    sAchseOrtho = "ZMINUS"
                    sDescriptionAchseOrtho = "4"
                Case ENUM_AXIS_TYPE.OBJPLZ
                    sAchseOrtho = "ZPLUS"
                    sDescriptionAchseOrtho = "1"
            End Select

            Call XMLSchreibe_CommandStart(w, "Rotate Alignment", "3")
            ' The two Axis fields share DTN 132 and are told apart by Index: 1 for the axis being
            ' rotated, 2 for the axis it turns about.
            Call XMLSchreibe_DataField(w, "Axis", sAchseMain, "132", "1", sDescriptionAchseMain)
            Call XMLSchreibe_DataField(w, "Axis", sAchseOrtho, "132", "2", sDescriptionAchseOrtho)
            Call XMLSchreibe_DataField(w, "Reference Id", sFeatID, "3")
            Call XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_RotateAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Rotate Offset Alignment about one signed axis by a fixed angle given as text. It
    ''' uses the same signed-axis table as the rotate and level writers.
    ''' </summary>
    Public Shared Sub XMLSchreibe_RotateOffsetAlignment(ByRef w As XmlTextWriter, CurAxis As ENUM_AXIS_TYPE, CurOffset As String)
        Try

            Dim sAchse As String = String.Empty
            Dim sDescriptionAchse As String = String.Empty
            Select Case CurAxis
                Case ENUM_AXIS_TYPE.OBJMINX
                    sAchse = "XMINUS"
                    sDescriptionAchse = "5"
                Case ENUM_AXIS_TYPE.OBJPLX
                    sAchse = "XPLUS"
                    sDescriptionAchse = "2"
                Case ENUM_AXIS_TYPE.OBJMINY
                    sAchse = "YMINUS"
                    sDescriptionAchse = "6"
                Case ENUM_AXIS_TYPE.OBJPLY
                    sAchse = "YPLUS"
                    sDescriptionAchse = "3"
                Case ENUM_AXIS_TYPE.OBJMINZ
                    sAchse = "ZMINUS"
                    sDescriptionAchse = "4"
                Case ENUM_AXIS_TYPE.OBJPLZ
                    sAchse = "ZPLUS"
                    sDescriptionAchse = "1"
            End Select

            Call XMLSchreibe_CommandStart(w, "Rotate Offset Alignment", "6")
            Call XMLSchreibe_DataField(w, "Axis", sAchse, "132",, sDescriptionAchse)
            Call XMLSchreibe_DataField(w, "Offset", CurOffset, "74")
            Call XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_RotateOffsetAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Level Alignment that sets the given signed axis from the feature sFeatID. The axis
    ''' mapping is the same six-entry table used by the rotate writers.
    ''' </summary>
    Public Shared Sub XMLSchreibe_LevelAlignment(ByRef w As XmlTextWriter, curaxis As ENUM_AXIS_TYPE, sFeatID As String)
        Try

            Dim sAchse As String = String.Empty
            Dim sDescriptionAchse As String = String.Empty
            Select Case curaxis
                Case ENUM_AXIS_TYPE.OBJMINX
                    sAchse = "XMINUS"
                    sDescriptionAchse = "5"
                Case ENUM_AXIS_TYPE.OBJPLX
                    sAchse = "XPLUS"
                    sDescriptionAchse = "2"
                Case ENUM_AXIS_TYPE.OBJMINY
                    sAchse = "YMINUS"
                    sDescriptionAchse = "6"
                Case ENUM_AXIS_TYPE.OBJPLY
                    sAchse = "YPLUS"
                    sDescriptionAchse = "3"
                Case ENUM_AXIS_TYPE.OBJMINZ
                    sAchse = "ZMINUS"
                    sDescriptionAchse = "4"
                Case ENUM_AXIS_TYPE.OBJPLZ
                    sAchse = "ZPLUS"
                    sDescriptionAchse = "1"
            End Select

            Call XMLSchreibe_CommandStart(w, "Level Alignment", "2")
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Axis", sAchse, "132", , sDescriptionAchse)
            Call XMLSchreibe_DataField(m_XMLTextWriter, "Reference Id", sFeatID, "3")
            Call XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_LevelAlignment")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a measured plane as three sibling parts. First a Measured Plane command with center,
    ''' normal, Id and hit count. Then one Basic Hit command per hit, with optional Move Point and
    ''' Move Circular commands between them. Last an End Feature command. The center and normal are
    ''' used for both theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredPlane(ByRef w As XmlTextWriter,
                                                 ByRef CurFeatCenter As Math.WAI.Point,
                                                 ByRef CurFeatNormalvector As Vektor3,
                                                 curHits As List(Of VectorPoint),
                                                 curID As String,
                                                 Optional IsOuterFeature As Boolean = False,
                                                 Optional dAdditionalSafeyDist As Double = 0)
        Try
            XMLSchreibe_CommandStart(w, "Measured Plane", "207")
            XMLSchreibe_TheoreticalXYZ(w, CurFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, CurFeatNormalvector)
            XMLSchreibe_MeasuredXYZ(w, CurFeatCenter)
            XMLSchreibe_MeasuredIJK(w, CurFeatNormalvector)
            XMLSchreibe_FeatureID(w, curID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39", , "1")
            XMLSchreibe_DataField(w, "Display Type", "OUTLINE", "185", , "2")
            ' The hit count equals curHits.Count, which matches the number of Basic Hit commands
            ' written below.
            XMLSchreibe_DataField(w, "Number of Hits", curHits.Count.ToString, "70")
            ' The feature command is closed before its hits, so the hits follow as sibling
            ' commands up to End Feature.
            XMLSchreibe_CommandEnd(w)
            ' The outer flag adds circular moves between hits, and a positive safety distance adds
            ' a move before each hit.
            XMLSchreibe_BasicHitsForMeasuredFeature(w, curHits, IsOuterFeature, dAdditionalSafeyDist)
            ' End Feature (CTN 213) closes the feature that the earlier commands started.
            XMLSchreibe_CommandStart(w, "End Feature", "213")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLScreibe_MeasuredPlane")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a measured point in the same three-part shape as the plane: feature command, basic
    ''' hits, End Feature. The center and vector fill both the theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredPoint(ByRef w As XmlTextWriter,
                ByRef CurFeatCenter As Math.WAI.Point,
                ByRef CurFeatNormalvector As Vektor3,
                curHits As List(Of VectorPoint),
                curID As String)
        Try
            XMLSchreibe_CommandStart(w, "Measured Point", "201")
            XMLSchreibe_TheoreticalXYZ(w, CurFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, CurFeatNormalvector)
            XMLSchreibe_MeasuredXYZ(w, CurFeatCenter)
            XMLSchreibe_MeasuredIJK(w, CurFeatNormalvector)
            XMLSchreibe_FeatureID(w, curID)
            ' Passing Nothing as the value leaves the Value attribute out, while ToggleIndex 1
            ' still selects the coordinate type.
            XMLSchreibe_DataField(w, "Coordinate Type", Nothing, "39", , "1")
            ' The hit count is always written as "1", whatever curHits holds.
            XMLSchreibe_DataField(w, "Number of Hits", "1", "70")
            XMLSchreibe_CommandEnd(w)
            ' The defaults (no outer flag and zero extra distance) mean no Move Point and no Move
            ' Circular commands are written between hits.
            XMLSchreibe_BasicHitsForMeasuredFeature(w, curHits)
            XMLSchreibe_CommandStart(w, "End Feature", "213")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one Basic Hit command per vector point, in list order, with the point and vector used
    ''' for both theoretical and measured values, Learn Mode NORMAL and Use Theoretical Vector YES.
    ''' An empty list writes nothing.
    ''' </summary>
    Public Shared Sub XMLSchreibe_BasicHitsForMeasuredFeature(ByRef w As XmlTextWriter, curVPs As List(Of VectorPoint), Optional IsOuterFeature As Boolean = False, Optional dAdditionalSafeyDist As Double = 0)
        Try
            Dim iActHit As Integer = 0
            For Each curVP In curVPs
                Dim curPrehitCoord As Point = New Point

                ' The approach point lies along the hit's vector, at a distance of prehit plus
                ' probe radius plus extra. For example, a point (10,0,0) with vector (1,0,0),
                ' m_Prehit 2, m_TheoProbeRad 1 and extra 3 gives (16,0,0).
                curPrehitCoord = curVP.Point + (m_Prehit + m_TheoProbeRad + dAdditionalSafeyDist) * curVP.Vector
                iActHit += 1
                ' The move to the approach point is written only for a positive extra distance.
                ' With the default 0, the point is computed but not used.
                If dAdditionalSafeyDist > 0 Then
                    ' "F10" writes each coordinate with ten decimals, for example 16 becomes
                    ' "16.0000000000".
                    XMLSchreibe_Move(w, curPrehitCoord.X.ToString("F10"), curPrehitCoord.Y.ToString("F10"), curPrehitCoord.Z.ToString("F10"))
                End If
                XMLSchreibe_CommandStart(w, "Basic Hit", "104")
                XMLSchreibe_TheoreticalXYZ(w, curVP.Point)
                XMLSchreibe_TheoreticalIJK(w, curVP.Vector)
                XMLSchreibe_MeasuredXYZ(w, curVP.Point)
                XMLSchreibe_MeasuredIJK(w, curVP.Vector)
                XMLSchreibe_DataField(w, "Learn Mode", "NORMAL", "232",, "1")
                XMLSchreibe_DataField(w, "Use Theoretical Vector", "YES", "281",, "2")
                XMLSchreibe_CommandEnd(w)
                ' Writes a circular move after every hit except the last, so four hits on an outer
                ' feature produce three Move Circular commands. And here is a non-short-circuit
                ' operator, so the count comparison is always evaluated.
                If IsOuterFeature And (iActHit < curVPs.Count) Then
                    XMLSchreibe_CommandStart(w, "Move Circular", "155")
                    XMLSchreibe_CommandEnd(w)
                End If
            Next
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_HitsForMeasuredFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Prehit Distance command. The Distance field carries Index "1", unlike the field in
    ''' the Retract Distance command.
    ''' </summary>
    Public Shared Sub XMLSchreibe_PrehitDistance(ByRef w As XmlTextWriter, PrehitValue As String)
        Try

            XMLSchreibe_CommandStart(w, "Prehit Distance", "100")
            XMLSchreibe_DataField(m_XMLTextWriter, "Distance", PrehitValue, "155", "1")
            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_PrehitDistance")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Retract Distance command whose Distance field has no Index attribute.
    ''' </summary>
    Public Shared Sub XMLSchreibe_RetractDistance(ByRef w As XmlTextWriter, RetractValue As String)
        Try
            XMLSchreibe_CommandStart(w, "Retract Distance", "101")
            XMLSchreibe_DataField(m_XMLTextWriter, "Distance", RetractValue, "155")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_RetractDistance")
        End Try
    End Sub

    ''' <summary>
    ''' Both mode writers use the same CTN 103. MANUAL is told apart by its Mode value and
    ''' ToggleIndex 2.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ModeManual(ByRef w As XmlTextWriter)
        Try
            XMLSchreibe_CommandStart(w, "Manual/DCC Mode", "103")
            XMLSchreibe_DataField(m_XMLTextWriter, "Mode", "MANUAL", "58", , "2")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ModeManual")
        End Try
    End Sub

    ''' <summary>
    ''' DCC uses ToggleIndex 1 on the same Mode field that the manual writer sets to 2.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ModeDCC(ByRef w As XmlTextWriter)
        Try
            XMLSchreibe_CommandStart(w, "Manual/DCC Mode", "103")
            XMLSchreibe_DataField(m_XMLTextWriter, "Mode", "DCC", "58", , "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ModeDCC")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Check Distance command with a distance and a find-hole percentage, both as text.
    ''' </summary>
    Public Shared Sub XMLSchreibe_CheckDistance(ByRef w As XmlTextWriter, sCheckDistance As String, sFindHolePercentage As String)
        Try

            XMLSchreibe_CommandStart(w, "Check Distance", "102")
            ' The DTN text is whatever ToString returns for that enum value: the member's name if
            ' one is defined with that value, otherwise the digits "155". The same applies to 460
            ' below.
            XMLSchreibe_DataField(m_XMLTextWriter, "Distance", sCheckDistance, CType(155, ENUM_FIELD_TYPES).ToString)
            XMLSchreibe_DataField(m_XMLTextWriter, "Find Hole", sFindHolePercentage, CType(460, ENUM_FIELD_TYPES).ToString)
            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_CheckDistance")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Relative Measure Mode command fixed to the LEGACY option with ToggleIndex 1.
    ''' </summary>
    Public Shared Sub XMLWrite_RMEASLegacyCommand(ByRef w As XmlTextWriter)
        Try
            XMLSchreibe_CommandStart(w, "Relative Measure Mode", "110")
            XMLSchreibe_DataField(m_XMLTextWriter, "Relative Measure Mode", "LEGACY (I,J,K, X,Y,Z)", "48",, "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLWrite_RMEASLegacyCommand")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an On Error command for one error type and mode, with an optional jump label. Both
    ''' ToggleIndex values are the enum's numeric value plus one.
    ''' </summary>
    Public Shared Sub XMLSchreibe_OnError(ByRef w As XmlTextWriter,
                                sLabelID As String,
                                ErrorType As ENUM_ERROR_TYPES,
                                ErrorMode As ENUM_ERROR_MODES)
        Try

            ' The ToggleIndex is the enum's number plus one, so a mode with value 0 gives "1" and
            ' a mode with value 2 gives "3".
            Dim sIndex As String = (ErrorMode + 1).ToString
            Dim sErrorMode As String = String.Empty
            ' A mode other than GOTO_, OFF or SET leaves the name empty, but its computed index is
            ' still written.
            Select Case ErrorMode
                Case ENUM_ERROR_MODES.GOTO_
                    sErrorMode = "GOTO"
                Case ENUM_ERROR_MODES.OFF
                    sErrorMode = "OFF"
                Case ENUM_ERROR_MODES.SET
                    sErrorMode = "SET"
            End Select

            Dim sErrorTypeToggle = (ErrorType + 1).ToString
            Dim sErrorType As String = String.Empty
            Select Case ErrorType
                Case ENUM_ERROR_TYPES.UNEXPECTED_HIT
                    sErrorType = "UNEXPECTED_HIT"
                Case ENUM_ERROR_TYPES.PROBE_MISS
                    sErrorType = "PROBE_MISS"
            End Select

            XMLSchreibe_CommandStart(w, "On Error", "78")
            ' Nothing skips the Label field altogether, while an empty string still writes it with
            ' Value="". The Label field carries Index "1".
            If sLabelID IsNot Nothing Then
                XMLSchreibe_DataField(m_XMLTextWriter, "Label", sLabelID, "200", "1")
            End If
            XMLSchreibe_DataField(m_XMLTextWriter, "Error Type", sErrorType, "201", , sErrorTypeToggle) '<- stelle im dropdown-menu
            XMLSchreibe_DataField(m_XMLTextWriter, "Error Mode", sErrorMode, "202",, sIndex)
            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_OnError")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an Assignment command with the destination and source expressions as plain text in
    ''' their Value attributes.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Assignment(ByRef w As XmlTextWriter, ByVal DestinationExpressionValue As String, ByVal SourceExpressionvalue As String)
        Try
            XMLSchreibe_CommandStart(w, "Assignment", "195")
            XMLSchreibe_DataField(m_XMLTextWriter, "Destination Expression", DestinationExpressionValue, "133")
            XMLSchreibe_DataField(m_XMLTextWriter, "Source Expression", SourceExpressionvalue, "134")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Move")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an If command. Mode carries Index "1" and the given mode text. The Source Expression
    ''' carries both a display value and the expression itself.
    ''' </summary>
    Public Shared Sub XMLSchreibe_If(ByRef w As XmlTextWriter, ByVal ModeTypeValue As String, ByVal sValue As String, ByVal SourceExpressionvalue As String)
        Try
            XMLSchreibe_CommandStart(w, "If", "74")

            XMLSchreibe_DataField(m_XMLTextWriter, "Mode", ModeTypeValue, "58", "1")

            With w
                ' Written directly rather than through XMLSchreibe_DataField so that Value and
                ' Expression are both always written, followed by DTN and no Index.
                .WriteStartElement("DataField")
                .WriteAttributeString("Description", "Source Expression")
                .WriteAttributeString("Value", sValue)
                .WriteAttributeString("Expression", SourceExpressionvalue)
                .WriteAttributeString("DTN", "134")
                .WriteEndElement()
            End With

            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_If")
        End Try
    End Sub

    ''' <summary>
    ''' Writes End If with CTN 73 and Mode "3". XMLSchreibe_Goto uses the same CTN, and the two
    ''' commands are told apart by the Mode value.
    ''' </summary>
    Public Shared Sub XMLSchreibe_EndIf(ByRef w As XmlTextWriter)
        Try
            XMLSchreibe_CommandStart(w, "End If", "73")
            XMLSchreibe_DataField(m_XMLTextWriter, "Mode", "3", "58")
            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_EndIf")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Goto that shares CTN 73 with End If but sets Mode "0" and adds the target label Id.
    ''' The label must match an Id written by XMLSchreibe_Label.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Goto(ByRef w As XmlTextWriter, sLabelID As String)
        Try
            XMLSchreibe_CommandStart(w, "Goto", "73")
            XMLSchreibe_DataField(m_XMLTextWriter, "Mode", "0", "58")
            XMLSchreibe_DataField(m_XMLTextWriter, "Label", sLabelID, "200")
            XMLSchreibe_CommandEnd(w)

        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Goto")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Label command whose Id is the target for XMLSchreibe_Goto and for the Label field
    ''' of On Error.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Label(ByRef w As XmlTextWriter, curLabelId As String)
        Try
            XMLSchreibe_CommandStart(w, "Label", "72")
            XMLSchreibe_DataField(m_XMLTextWriter, "Id", curLabelId, "2")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Label")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Set Active Tip command from tip direction components given as text, with an empty
    ''' Id and a Theoretical Angle of 0.
    ''' </summary>
    Public Shared Sub XMLSchreibe_Tip(ByRef w As XmlTextWriter, I As String, J As String, K As String)
        Try
            XMLSchreibe_CommandStart(w, "Set Active Tip", "60")
            XMLSchreibe_DataField(w, "Id", "", "2")
            XMLSchreibe_DataField(w, "Tip I", I, "229")
            XMLSchreibe_DataField(w, "Tip J", J, "230")
            XMLSchreibe_DataField(w, "Tip K", K, "231")
            XMLSchreibe_DataField(w, "Theoretical Angle", "0", "38")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Tip")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an Id field with DTN 2, the same field as XMLSchreibe_FeatureID, but as an instance
    ''' method.
    ''' </summary>
    Public Sub XMLSchreibe_ID(ByRef w As XmlTextWriter, curID As String)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Id", curID, "2")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ID")
        End Try
    End Sub

#End Region

#Region "Datenpartbefehle"

    ''' <summary>
    ''' Writes Theoretical X, Y and Z (DTN 7, 8, 9) from the point. Each can carry an expression
    ''' that ties the field to another value.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point,
                    Optional sExpressionX As String = Nothing,
                    Optional sExpressionY As String = Nothing,
                    Optional sExpressionZ As String = Nothing)
        Try
            ' An expression gets ".NOM" appended, so "CIR1.X" becomes "CIR1.X.NOM". Nothing leaves
            ' the Expression attribute out.
            If sExpressionX IsNot Nothing Then
                sExpressionX = sExpressionX & ".NOM"
            End If
            If sExpressionY IsNot Nothing Then
                sExpressionY = sExpressionY & ".NOM"
            End If
            If sExpressionZ IsNot Nothing Then
                sExpressionZ = sExpressionZ & ".NOM"
            End If
            ' The two commas before the expression skip Index and ToggleIndex, so these fields
            ' carry neither.
            XMLSchreibe_DataField(w, "Theoretical X", curFeatCenter.X.ToString, "7",, , sExpressionX)
            XMLSchreibe_DataField(w, "Theoretical Y", curFeatCenter.Y.ToString, "8",, , sExpressionY)
            XMLSchreibe_DataField(w, "Theoretical Z", curFeatCenter.Z.ToString, "9",, , sExpressionZ)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the second theoretical point (DTN 393 to 395). The generic feature writers pass the
    ''' same center here as for the first point.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalXYZ_2(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical X2", curFeatCenter.X.ToString, "393")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Y2", curFeatCenter.Y.ToString, "394")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Z2", curFeatCenter.Z.ToString, "395")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalXYZ_2")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the theoretical start point of a line-type feature with DTN 10 to 12.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalStartXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Start X", curFeatCenter.X.ToString, "10")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Start Y", curFeatCenter.Y.ToString, "11")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Start Z", curFeatCenter.Z.ToString, "12")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalStartXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the theoretical end point with DTN 13 to 15, which the line writers pair with the
    ''' start point above.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalEndXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical End X", curFeatCenter.X.ToString, "13")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical End Y", curFeatCenter.Y.ToString, "14")
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical End Z", curFeatCenter.Z.ToString, "15")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalEndXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the theoretical direction I, J, K with DTN 16 to 18. Components are written with the
    ''' default Double.ToString.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalIJK(ByRef w As XmlTextWriter, curTheoVector As Vektor3)
        Try
            XMLSchreibe_DataField(w, "Theoretical I", curTheoVector.I.ToString, "16")
            XMLSchreibe_DataField(w, "Theoretical J", curTheoVector.J.ToString, "17")
            XMLSchreibe_DataField(w, "Theoretical K", curTheoVector.K.ToString, "18")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the angle vector through XMLSchreibe_VectorIJK with DTN 103 to 105, which gives the
    ''' descriptions "Angle Vector I", "Angle Vector J" and "Angle Vector K".
    ''' </summary>
    Public Shared Sub XMLSchreibe_AngleIJK(ByRef w As XmlTextWriter, curAngleVector As Vektor3)

        Try
            XMLSchreibe_VectorIJK(w, curAngleVector, "Angle Vector", "103", "104", "105")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AngleIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the theoretical slot direction with DTN 109 to 111, which the round-slot writers use
    ''' next to the normal vector.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalSlotIJK(ByRef w As XmlTextWriter, curSlotVector As Vektor3)

        Try
            XMLSchreibe_VectorIJK(w, curSlotVector, "Theoretical Slot Vector", "109", "110", "111")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalSlotIJK")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the measured slot direction with DTN 307 to 309, the measured counterpart of the
    ''' theoretical slot vector.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredSlotIJK(ByRef w As XmlTextWriter, curSlotVector As Vektor3)

        Try
            XMLSchreibe_VectorIJK(w, curSlotVector, "Measured Slot Vector", "307", "308", "309")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredSlotIJK")
        End Try

    End Sub

    ''' <summary>
    ''' Writes Measured X, Y and Z (DTN 22 to 24). It works like the theoretical writer, but the
    ''' suffix ".MEAS" is added to each expression that is not Nothing.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point,
                    Optional sExpressionX As String = Nothing,
                    Optional sExpressionY As String = Nothing,
                    Optional sExpressionZ As String = Nothing)
        Try
            ' Adds ".MEAS", so "CIR1.X" becomes "CIR1.X.MEAS". The same base expressions given to
            ' the theoretical writer end in ".NOM".
            If sExpressionX IsNot Nothing Then
                sExpressionX = sExpressionX & ".MEAS"
            End If
            If sExpressionY IsNot Nothing Then
                sExpressionY = sExpressionY & ".MEAS"
            End If
            If sExpressionZ IsNot Nothing Then
                sExpressionZ = sExpressionZ & ".MEAS"
            End If
            XMLSchreibe_DataField(w, "Measured X", curFeatCenter.X.ToString, "22",, , sExpressionX)
            XMLSchreibe_DataField(w, "Measured Y", curFeatCenter.Y.ToString, "23",, , sExpressionY)
            XMLSchreibe_DataField(w, "Measured Z", curFeatCenter.Z.ToString, "24",, , sExpressionZ)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredXYZ")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the second measured point with DTN 396 to 398, the measured counterpart of
    ''' XMLSchreibe_TheoreticalXYZ_2.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredXYZ_2(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured X2", curFeatCenter.X.ToString, "396")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Y2", curFeatCenter.Y.ToString, "397")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Z2", curFeatCenter.Z.ToString, "398")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the measured start point with DTN 310 to 312. The line writers pass the same point as
    ''' for the theoretical start.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredStartXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point)

        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Start X", curFeatCenter.X.ToString, "310")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Start Y", curFeatCenter.Y.ToString, "311")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Start Z", curFeatCenter.Z.ToString, "312")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredStartXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the measured end point with DTN 313 to 315.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredEndXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured End X", curFeatCenter.X.ToString, "313")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured End Y", curFeatCenter.Y.ToString, "314")
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured End Z", curFeatCenter.Z.ToString, "315")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredEndXYZ")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the measured direction I, J, K with DTN 25 to 27. Callers pass the same vector they
    ''' used for the theoretical direction.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredIJK(ByRef w As XmlTextWriter, curMeasVector As Vektor3)

        Try
            XMLSchreibe_DataField(w, "Measured I", curMeasVector.I.ToString, "25")
            XMLSchreibe_DataField(w, "Measured J", curMeasVector.J.ToString, "26")
            XMLSchreibe_DataField(w, "Measured K", curMeasVector.K.ToString, "27")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the target point with DTN 19 to 21. The cylinder and cone writers pass a point
    ''' shifted by the surface thickness instead of the center.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TargetXYZ(ByRef w As XmlTextWriter, curFeatCenter As Point)
        Try
            XMLSchreibe_DataField(w, "Target X", curFeatCenter.X.ToString, "19")
            XMLSchreibe_DataField(w, "Target Y", curFeatCenter.Y.ToString, "20")
            XMLSchreibe_DataField(w, "Target Z", curFeatCenter.Z.ToString, "21")
        Catch ex As Exception
            GenericExeptionMessage(ex, "_XMLSchreibe_DataField")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the target direction with DTN 31 to 33.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TargetIJK(ByRef w As XmlTextWriter, curVector As Vektor3)
        Try
            XMLSchreibe_DataField(w, "Target I", curVector.I.ToString, "31")
            XMLSchreibe_DataField(w, "Target J", curVector.J.ToString, "32")
            XMLSchreibe_DataField(w, "Target K", curVector.K.ToString, "33")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TargetIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the report vector with DTN 121 to 123. The auto feature writers pass the feature
    ''' normal.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ReportVectorIJK(ByRef w As XmlTextWriter, curReportVector As Vektor3)

        Try
            XMLSchreibe_DataField(w, "Report Vector I", curReportVector.I.ToString, "121")
            XMLSchreibe_DataField(w, "Report Vector J", curReportVector.J.ToString, "122")
            XMLSchreibe_DataField(w, "Report Vector K", curReportVector.K.ToString, "123")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the update vector with DTN 127 to 129.
    ''' </summary>
    Public Shared Sub XMLSchreibe_UpdateVectorIJK(ByRef w As XmlTextWriter, curUpdateVector As Vektor3)

        Try
            XMLSchreibe_DataField(w, "Update Vector I", curUpdateVector.I.ToString, "127")
            XMLSchreibe_DataField(w, "Update Vector J", curUpdateVector.J.ToString, "128")
            XMLSchreibe_DataField(w, "Update Vector K", curUpdateVector.K.ToString, "129")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_UpdateVectorIJK")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the surface vector with DTN 112 to 114. The best-fit line uses a fixed (0,0,1), while
    ''' the cast line uses its own direction.
    ''' </summary>
    Public Shared Sub XMLSchreibe_SurfaceVectorIJK(ByRef w As XmlTextWriter, curUpdateVector As Vektor3)

        Try
            XMLSchreibe_DataField(m_XMLTextWriter, "Surface Vector I", curUpdateVector.I.ToString, "112")
            XMLSchreibe_DataField(m_XMLTextWriter, "Surface Vector J", curUpdateVector.J.ToString, "113")
            XMLSchreibe_DataField(m_XMLTextWriter, "Surface Vector K", curUpdateVector.K.ToString, "114")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_SurfaceVectorIJK")
        End Try
    End Sub

#End Region

#Region "Featurebefehle"

    ''' <summary>
    ''' Writes one REPT Comment command whose lines come from the feature's TXT list. The lines sit
    ''' in a DataArray, and the Id field has no Value attribute.
    ''' </summary>
    Public Shared Sub XMLSchreibe_The3CommentLines(ByRef w As XmlTextWriter, curCSVFeature As ClsCSVFeature)
        Try
            With w
                ' A missing or empty list ends early, so the loop below always has items to
                ' read.
                If curCSVFeature.TXT Is Nothing OrElse curCSVFeature.TXT.Items.Count = 0 Then
                    Return
                End If
                .WriteComment("Comment")
                .WriteStartElement("Command")
                .WriteAttributeString("Type", "Comment")
                .WriteAttributeString("CTN", "170")
                XMLSchreibe_DataField(w, "Id", Nothing, "2")
                XMLSchreibe_DataField(w, "Comment Type", "REPT", "190",, "2")
                .WriteStartElement("DataArray")

                Dim iZaehler_Kommentar As Integer = 0
                ' The list is read from last to first while Index counts up from 1. Items [a, b,
                ' c] are written as c at index 1, b at index 2 and a at index 3.
                For i = curCSVFeature.TXT.Items.Count To 1 Step -1
                    iZaehler_Kommentar = iZaehler_Kommentar + 1
                    XMLSchreibe_DataField(w, "Comment", curCSVFeature.TXT.Items(i - 1),
                                          "189", iZaehler_Kommentar.ToString)
                Next

                ' Closes the DataArray and then the Command it was written into by hand. Two
                ' closes are needed because the command was not opened through
                ' XMLSchreibe_CommandStart.
                .WriteEndElement()

                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "_XMLSchreibe_DataField")
        End Try

    End Sub

    ''' <summary>
    ''' Writes a distance dimension between two features, either 2D (with an axis reference) or 3D.
    ''' The dimension uses fixed units, analysis and output settings, and its Max, Min, Deviation
    ''' and Out Tol are written as 0.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MerkmalAbstand(ByRef w As XmlTextWriter,
                    curCSVFeature As ClsCSVFeature,
                    sDimID As String,
                    sType2D3D As String,
                    sRefFeat1 As String,
                    sRefFeat2 As String,
                    sAxis As String,
                    sNominalDist As String,
                    sUppTol As String,
                    sLowTol As String,
                    sOutputType As String)

        Try
            ' Output Type ToggleIndex defaults to "4". Only the text "BOTH" changes it, to "3".
            Dim iOutputType As String = "4"
            Select Case sType2D3D
                Case "2D"
                    XMLSchreibe_CommandStart(w, "Dimension 2d Distance", "1107")
                Case "3D"
                    XMLSchreibe_CommandStart(w, "Dimension 3d Distance", "1106")
                Case Else
                    ' An unknown type throws before XMLSchreibe_CommandStart has run, so nothing
                    ' is written for this dimension. The catch below reports the message.
                    Throw New Exception("Unknown sType2D3D: " & sType2D3D)
            End Select

            Select Case sOutputType
                Case "BOTH"
                    iOutputType = "3"
            End Select

            XMLSchreibe_DataField(w, "Id", sDimID, "2")

            ' A 2D distance lists three references, the two features and then the axis. A 3D
            ' distance lists only the two features. Index runs 1..n in that order.
            Select Case sType2D3D
                Case "2D"
                    Dim sReferenceArr = New String() {sRefFeat1, sRefFeat2, sAxis}
                    XMLSchreibe_DataArrayWithReferenceIDs(w, sReferenceArr)
                Case "3D"
                    Dim sReferenceArr = New String() {sRefFeat1, sRefFeat2}
                    XMLSchreibe_DataArrayWithReferenceIDs(w, sReferenceArr)
            End Select

            XMLSchreibe_DataField(w, "Perpendicular/Parallel", "PAR", "170",, "2")
            XMLSchreibe_DataField(w, "Radius Type", "NO_RADIUS", "171",, "1")
            XMLSchreibe_DataField(w, "Unit Type", "MM", "172",, "2")
            XMLSchreibe_DataField(w, "Graphic Analysis", "OFF", "162",, "1")
            XMLSchreibe_DataField(w, "Textual Analysis", "OFF", "163",, "1")
            XMLSchreibe_DataField(w, "Arrow Multiplier", "10", "164")
            ' The caller's output type text is written as given, and only its ToggleIndex is
            ' derived from it.
            XMLSchreibe_DataField(w, "Output Type", sOutputType, "165",, iOutputType)
            XMLSchreibe_DataField(w, "Axis", "M", "132")
            XMLSchreibe_DataField(w, "2D/3D Type", sType2D3D, "131")
            XMLSchreibe_DataField(w, "SHORTEST", "OFF", "51",, "1")
            XMLSchreibe_DataField(w, "Nominal", sNominalDist, "166")
            XMLSchreibe_DataField(w, "Plus Tolerance", sUppTol, "167")
            XMLSchreibe_DataField(w, "Minus Tolerance", sLowTol, "168")
            XMLSchreibe_DataField(w, "Max", "0", "332")
            XMLSchreibe_DataField(w, "Min", "0", "336")
            XMLSchreibe_DataField(w, "Deviation", "0", "340")
            XMLSchreibe_DataField(w, "Out Tol", "0", "344")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MerkmalAbstand")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a location dimension for one CSV feature. The Dimension Location header is written
    ''' first, then one axis command per tolerance item in TG.TolItems, then End Dimension. The
    ''' header has Id "LAGE_" plus the feature name, and the feature name as its reference.
    ''' </summary>
    Public Sub XMLSchreibe_Merkmal(ByRef w As XmlTextWriter,
                    curCSVFeature As ClsCSVFeature)
        Try
            With w
                .WriteComment("Dimension Location")
                .WriteStartElement("Command")
                .WriteAttributeString("Type", "Dimension Location")
                .WriteAttributeString("CTN", "1000")
                XMLSchreibe_DataField(m_XMLTextWriter, "Id", "LAGE_" & curCSVFeature.CSVFeatureName, "2")
                XMLSchreibe_DataField(m_XMLTextWriter, "Reference Id", curCSVFeature.CSVFeatureName, "3")
                XMLSchreibe_DataField(m_XMLTextWriter, "Graphic Analysis", "OFF", "162",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Textual Analysis", "OFF", "163",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Arrow Multiplier", "10", "164")
                XMLSchreibe_DataField(m_XMLTextWriter, "Output Type", "BOTH", "165",, "3")
                XMLSchreibe_DataField(m_XMLTextWriter, "Unit Type", "MM", "172",, "2")
                XMLSchreibe_DataField(m_XMLTextWriter, "Standard Deviation", "0", "181")
                XMLSchreibe_DataField(m_XMLTextWriter, "Half Angle", "NO", "880",, "1")
                ' The header Command is closed before the axis commands, so they follow as
                ' siblings up to End Dimension rather than inside it.
                .WriteEndElement()

                ' Each tolerance Type selects the axis and the nominal source. 10 gives X (1002),
                ' 11 gives Y (1003), 12 gives Z (1004) and 13 gives Var1 (1005). 2 gives 1008 with
                ' nominal "0", and 4 depends on the feature type.
                For Each curTOL In curCSVFeature.TG.TolItems

                    'tol-items nur lesen
                    Select Case curTOL.Type
                        Case "10"
                            XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.X, curTOL.Upper, curTOL.Lower, CType(1002, OBTYPE))
                        Case "11"
                            XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.Y, curTOL.Upper, curTOL.Lower, CType(1003, OBTYPE))
                        Case "12"
                            XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.Z, curTOL.Upper, curTOL.Lower, CType(1004, OBTYPE))
                        Case "13"
                            XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.Var1, curTOL.Upper, curTOL.Lower, CType(1005, OBTYPE))
                        Case "4"
                            ' For feature types 648, 654, 656 and 657, type 4 takes Var1 as code
                            ' 1005. Every other feature type takes Var2 as code 1012.
                            Select Case CInt(curCSVFeature.PCDFeatureFeatureType)
                                Case 648, 654, 656, 657
                                    XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.Var1, curTOL.Upper, curTOL.Lower, CType(1005, OBTYPE)) 'Locatbefehl
                                Case Else
                                    XMLSchreibe_DimensionAxis(m_XMLTextWriter, curCSVFeature.Var2, curTOL.Upper, curTOL.Lower, CType(1012, OBTYPE)) 'Locatbefehl
                            End Select
                        Case "2"
                            XMLSchreibe_DimensionAxis(m_XMLTextWriter, "0", curTOL.Upper, curTOL.Lower, CType(1008, OBTYPE))
                        ' An unknown type shows a message box, adds no command and does not stop
                        ' the loop, so the remaining items are still written.
                        Case Else
                            MessageBox.Show("XMLSchreibe_Merkmal - curTOL.Type = " & curTOL.Type,
                            "XMLSchreibe_Merkmal", MessageBoxButtons.OK, MessageBoxIcon.Question)
                    End Select

                Next

                ' End Dimension (CTN 1001) closes the group started by the Dimension Location
                ' header.
                .WriteComment("End Dimension")
                .WriteStartElement("Command")
                .WriteAttributeString("Type", "End Dimension")
                .WriteAttributeString("CTN", "1001")
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_Merkmal")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one axis command of a location dimension. The comment and Type come from the axis
    ''' code, and the CTN is the code's numeric value. Nominal and Measured carry the same value.
    ''' </summary>
    Public Shared Sub XMLSchreibe_DimensionAxis(ByRef w As XmlTextWriter, curValue As String, curTolUpper As String, curTolLower As String, curAxisType As OBTYPE)

        Try
            Dim sComment As String = Nothing
            Dim sActValue As String = Nothing
            ' 1002 to 1005 and 1012 name the location and pass curValue through. 1008 names "T
            ' Location" and fixes the value at "0". The codes 1006, 1007 and 1009 to 1011 set
            ' nothing, which leaves the comment, Type and value as Nothing.
            Select Case CInt(curAxisType)
                Case 1002
                    sComment = "X Location"
                    sActValue = curValue
                Case 1003
                    sComment = "Y Location"
                    sActValue = curValue
                Case 1004
                    sActValue = curValue
                    sComment = "Z Location"
                Case 1005
                    sComment = "D Location"
                    sActValue = curValue
                Case 1006
                Case 1007
                Case 1008
                    sComment = "T Location"
                    sActValue = "0"
                Case 1009
                Case 1010
                Case 1011
                Case 1012
                    sComment = "L Location"
                    sActValue = curValue
            End Select

            With w
                .WriteComment(sComment)
                .WriteStartElement("Command")
                .WriteAttributeString("Type", sComment)
                ' Converting the enum to Double and then to text gives its plain number, so code
                ' 1002 is written as CTN "1002".
                .WriteAttributeString("CTN", CType(curAxisType, Double).ToString)
                ' Nominal and Measured get the same text, and Deviation and Out Tol are fixed at
                ' 0, so the written dimension shows no deviation.
                XMLSchreibe_DataField(m_XMLTextWriter, "Nominal", sActValue, "166")
                XMLSchreibe_DataField(m_XMLTextWriter, "Measured", sActValue, "328")
                XMLSchreibe_DataField(m_XMLTextWriter, "Plus Tolerance", curTolUpper, "167")
                XMLSchreibe_DataField(m_XMLTextWriter, "Minus Tolerance", curTolLower, "168")
                XMLSchreibe_DataField(m_XMLTextWriter, "Deviation", "0", "340")
                XMLSchreibe_DataField(m_XMLTextWriter, "Out Tol", "0", "344")
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "_XMLSchreibe_DataField")
        End Try

    End Sub
    ''' <summary>
    ''' Writes a DataArray with one "Basic Hit" entry per vector point, indexed 1..n. Only the count
    ''' of points matters here, and an empty list writes an empty DataArray.
    ''' </summary>
    Public Shared Sub XMLSchreibe_HitsForAutoFeature(ByRef w As XmlTextWriter, curVPs As List(Of VectorPoint))
        Try
            With w
                .WriteStartElement("DataArray")
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, "Hit Type", "Basic Hit", "359", (i + 1).ToString)
                Next
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "_XMLSchreibe_DataField")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a VECTOR POINT (CONTACT) auto feature in which the single point and its vector fill
    ''' the theoretical, measured and target values. The report and update vectors are also the
    ''' point's vector, and thickness is fixed at THICKNESS_NONE and 0. The command is closed by the
    ''' final WriteEndElement.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AutoVectorFeature(ByRef w As XmlTextWriter,
                                                    curCSVFeature As ClsCSVFeature,
                                                    curPoint As VectorPoint,
                                                    curID As String,
                                                    Optional sRMeasArr As String() = Nothing)
        Try
            With w
                ' Without explicit references, all three relative-measure fields default to
                ' "<Current Alignment>".
                If sRMeasArr Is Nothing Then
                    sRMeasArr = New String() {"<Current Alignment>", "<Current Alignment>", "<Current Alignment>"}
                End If
                XMLSchreibe_CommandStart(w, "VECTOR POINT (CONTACT)", "602")
                XMLSchreibe_TheoreticalIJK(w, curPoint.Vector)
                XMLSchreibe_TheoreticalXYZ(w, curPoint.Point)
                ' The cylindrical R, A and H fields are written with empty values because the
                ' point is given in Cartesian form.
                XMLSchreibe_DataField(w, "Theoretical R", "", "565")
                XMLSchreibe_DataField(w, "Theoretical A", "", "566")
                XMLSchreibe_DataField(w, "Theoretical H", "", "567")
                XMLSchreibe_ReportVectorIJK(w, curPoint.Vector) 'Report Vector
                XMLSchreibe_UpdateVectorIJK(w, curPoint.Vector)
                XMLSchreibe_MeasuredIJK(w, curPoint.Vector)
                XMLSchreibe_MeasuredXYZ(w, curPoint.Point)
                XMLSchreibe_DataField(w, "Measured R", "", "568")
                XMLSchreibe_DataField(w, "Measured A", "", "569")
                XMLSchreibe_DataField(w, "Measured H", "", "570")
                XMLSchreibe_TargetXYZ(w, curPoint.Point)
                XMLSchreibe_TargetIJK(w, curPoint.Vector)
                XMLSchreibe_DataField(w, "Target R", "", "571")
                XMLSchreibe_DataField(w, "Target A", "", "572")
                XMLSchreibe_DataField(w, "Target H", "", "573")
                XMLSchreibe_ReportVectorIJK(w, curPoint.Vector) 'Report Vector
                XMLSchreibe_UpdateVectorIJK(w, curPoint.Vector)
                XMLSchreibe_DataField(w, "Id", curID, "2")
                XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
                ' Writes the three relative-measure references. The array must have at least three
                ' items, and only the first three are used.
                XMLSchreibe_RMEASLines(w, sRMeasArr)
                XMLSchreibe_DataField(w, "Best Fit Math Type", "", "51")
                XMLSchreibe_DataField(w, "Noms Mode", "NOMINALS", "233",, "3")
                XMLSchreibe_DataField(w, "Surface Thickness Type", "THICKNESS_NONE", "41",, "3")
                XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
                XMLSchreibe_DataField(w, "Auto Clear Plane", "", "234")
                XMLSchreibe_DataField(w, "Auto Wrist", "NO", "533",, "1")
                XMLSchreibe_DataField(w, "Auto Rotary Table", "", "831")
                XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
                XMLSchreibe_DataField(w, "Snap", Nothing, "43",, "1")
                XMLSchreibe_DataField(w, "Graphic Analysis", Nothing, "162",, "1")
                XMLSchreibe_DataField(w, "Feature Locator BMP", "NO", "287",, "1")
                XMLSchreibe_DataField(w, "Feature Locator BMP File", "", "152")
                XMLSchreibe_DataField(w, "Feature Locator WAV", "NO", "288",, "1")
                XMLSchreibe_DataField(w, "Feature Locator WAV File", "", "322")
                XMLSchreibe_DataField(w, "Feature Locator Text", "", "189")
                XMLSchreibe_DataField(w, "Avoidance Move", "NO", "45",, "1")
                XMLSchreibe_DataField(w, "Avoidance Move Distance", "0", "79")
                XMLSchreibe_DataField(w, "Display Advanced Parameters", "NO", "510",, "1")
                XMLSchreibe_DataField(w, "Display Hits", "NO", "236",, "1")
                XMLSchreibe_DataField(w, "Display Probe Parameters", "NO", "607",, "2")
                ' Closes the Command opened by XMLSchreibe_CommandStart. It has the same effect as
                ' XMLSchreibe_CommandEnd.
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AutoVectorFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same VECTOR POINT (CONTACT) command as XMLSchreibe_AutoVectorFeature, but the
    ''' thickness fields follow the feature: the type depends on IsMarkedForFlipVector and the value
    ''' is taken from Thick.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AutoVectorFeature_WithACTLThickness(ByRef w As XmlTextWriter,
                                    curCSVFeature As ClsCSVFeature,
                                    curPoint As VectorPoint,
                                    curID As String,
                                    Optional sRMeasArr As String() = Nothing)
        Try
            With w
                If sRMeasArr Is Nothing Then
                    sRMeasArr = New String() {"<Current Alignment>", "<Current Alignment>", "<Current Alignment>"}
                End If
                XMLSchreibe_CommandStart(w, "VECTOR POINT (CONTACT)", "602")
                XMLSchreibe_TheoreticalIJK(w, curPoint.Vector)
                XMLSchreibe_TheoreticalXYZ(w, curPoint.Point)
                XMLSchreibe_DataField(w, "Theoretical R", "", "565")
                XMLSchreibe_DataField(w, "Theoretical A", "", "566")
                XMLSchreibe_DataField(w, "Theoretical H", "", "567")
                XMLSchreibe_ReportVectorIJK(w, curPoint.Vector) 'Report Vector
                XMLSchreibe_UpdateVectorIJK(w, curPoint.Vector)
                XMLSchreibe_MeasuredIJK(w, curPoint.Vector)
                XMLSchreibe_MeasuredXYZ(w, curPoint.Point)
                XMLSchreibe_DataField(w, "Measured R", "", "568")
                XMLSchreibe_DataField(w, "Measured A", "", "569")
                XMLSchreibe_DataField(w, "Measured H", "", "570")
                XMLSchreibe_TargetXYZ(w, curPoint.Point)
                XMLSchreibe_TargetIJK(w, curPoint.Vector)
                XMLSchreibe_DataField(w, "Target R", "", "571")
                XMLSchreibe_DataField(w, "Target A", "", "572")
                XMLSchreibe_DataField(w, "Target H", "", "573")
                XMLSchreibe_ReportVectorIJK(w, curPoint.Vector) 'Report Vector
                XMLSchreibe_UpdateVectorIJK(w, curPoint.Vector)
                XMLSchreibe_DataField(w, "Id", curID, "2")
                XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")


                XMLSchreibe_RMEASLines(w, sRMeasArr)
                XMLSchreibe_DataField(w, "Best Fit Math Type", "", "51")
                XMLSchreibe_DataField(w, "Noms Mode", "NOMINALS", "233",, "3")
                ' A flagged feature gets ACTL_THICKNESS with ToggleIndex 2, any other gets
                ' THICKNESS_NONE with ToggleIndex 3. Thick is written in both cases on the next
                ' line.
                If curCSVFeature.IsMarkedForFlipVector Then
                    XMLSchreibe_DataField(w, "Surface Thickness Type", "ACTL_THICKNESS", "41",, "2")
                Else
                    XMLSchreibe_DataField(w, "Surface Thickness Type", "THICKNESS_NONE", "41",, "3")
                End If
                XMLSchreibe_DataField(w, "Surface Thickness", curCSVFeature.Thick, "77")
                XMLSchreibe_DataField(w, "Auto Clear Plane", "", "234")
                XMLSchreibe_DataField(w, "Auto Wrist", "NO", "533",, "1")
                XMLSchreibe_DataField(w, "Auto Rotary Table", "", "831")
                XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
                XMLSchreibe_DataField(w, "Snap", Nothing, "43",, "1")
                XMLSchreibe_DataField(w, "Graphic Analysis", Nothing, "162",, "1")
                XMLSchreibe_DataField(w, "Feature Locator BMP", "NO", "287",, "1")
                XMLSchreibe_DataField(w, "Feature Locator BMP File", "", "152")
                XMLSchreibe_DataField(w, "Feature Locator WAV", "NO", "288",, "1")
                XMLSchreibe_DataField(w, "Feature Locator WAV File", "", "322")
                XMLSchreibe_DataField(w, "Feature Locator Text", "", "189")
                XMLSchreibe_DataField(w, "Avoidance Move", "NO", "45",, "1")
                XMLSchreibe_DataField(w, "Avoidance Move Distance", "0", "79")
                XMLSchreibe_DataField(w, "Display Advanced Parameters", "NO", "510",, "1")
                XMLSchreibe_DataField(w, "Display Hits", "NO", "236",, "1")
                XMLSchreibe_DataField(w, "Display Probe Parameters", "NO", "607",, "2")
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AutoVectorFeature_WithACTLThickness")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a SPHERE (CONTACT) auto feature whose center, normal and diameter (Var1) fill the
    ''' theoretical, measured and target values. After the settings it writes DataArrays of the
    ''' center followed by each hit's position and vector.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AutoSphereFeature(ByRef w As XmlTextWriter, curFeatCenter As Point,
                                                    curFeatNormalVector As Vektor3, curFeatOrientVector As Vektor3,
                                                    curHits As List(Of VectorPoint), curID As String, curCSVFeature As ClsCSVFeature, Optional sRMeasArr As String() = Nothing)
        Try
            XMLSchreibe_CommandStart(w, "SPHERE (CONTACT)", "613")


            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)

            XMLSchreibe_TheoreticalIJK(w, curFeatNormalVector)
            XMLSchreibe_AngleIJK(w, curFeatOrientVector)
            XMLSchreibe_DataField(w, "Theoretical Diameter", curCSVFeature.Var1, "34")
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatNormalVector)
            XMLSchreibe_DataField(w, "Measured Diameter", curCSVFeature.Var1, "29")
            XMLSchreibe_TargetXYZ(w, curFeatCenter)
            XMLSchreibe_TargetIJK(w, curFeatNormalVector)
            XMLSchreibe_DataField(w, "Inner/Outer", "OUT", "40",, "1")
            ' Start and end angles are fixed pairs split by Index: 0 and 51.05755873 for the
            ' start, 360 and 90 for the end. They do not come from the feature.
            XMLSchreibe_DataField(w, "Start Angle", "0", "98", "1")
            XMLSchreibe_DataField(w, "Start Angle", "51.05755873", "98", "2")
            XMLSchreibe_DataField(w, "End Angle", "360", "99", "1")
            XMLSchreibe_DataField(w, "End Angle", "90", "99", "2")
            XMLSchreibe_ReportVectorIJK(w, curFeatNormalVector)    'Report Vector
            XMLSchreibe_FeatureID(w, curID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_RMEASLines(w, sRMeasArr)
            XMLSchreibe_DataField(w, "Best Fit Math Type", "LEAST_SQR", "51",, "1")
            XMLSchreibe_DataField(w, "Noms Mode", "NOMINALS", "233",, "3")
            ' An unflagged feature gets THICKNESS_NONE and 0. A flagged one gets ACTL_THICKNESS
            ' with Thick, or "0" when Thick is empty.
            If Not curCSVFeature.IsMarkedForFlipVector Then
                XMLSchreibe_DataField(w, "Surface Thickness Type", "THICKNESS_NONE", "41",, "3")
                XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
            Else
                XMLSchreibe_DataField(w, "Surface Thickness Type", "ACTL_THICKNESS", "41",, "2")
                If curCSVFeature.Thick = String.Empty Then
                    XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
                Else
                    XMLSchreibe_DataField(w, "Surface Thickness", curCSVFeature.Thick, "77")
                End If
            End If

            ' These fields are written with Index "1" and no Value attribute, because Nothing
            ' leaves Value out.
            XMLSchreibe_DataField(w, "Auto Clear Plane", Nothing, "234", "1") 'erwartet index 1 !!!
            XMLSchreibe_DataField(w, "Auto Wrist", Nothing, "533", "1", "1") 'erwartet index 1 !!! und field wrist = yes
            XMLSchreibe_DataField(w, "Auto Rotary Table", Nothing, "831", "1") 'erwartet index 1 !!!
            XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
            XMLSchreibe_DataField(w, "Graphic Analysis", Nothing, "162", "1", "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP", Nothing, "287", "1", "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP File", Nothing, "152", "1")
            XMLSchreibe_DataField(w, "Feature Locator WAV", Nothing, "288", "1", "1")
            XMLSchreibe_DataField(w, "Feature Locator WAV File", Nothing, "322", "1")
            XMLSchreibe_DataField(w, "Feature Locator Text", Nothing, "189", "1")
            XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
            XMLSchreibe_DataField(w, "Graphic Analysis", "NO", "162",, "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP", "NO", "287",, "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP File", "", "152")
            XMLSchreibe_DataField(w, "Feature Locator WAV", "NO", "288",, "1")
            XMLSchreibe_DataField(w, "Feature Locator WAV File", "", "322")
            XMLSchreibe_DataField(w, "Feature Locator Text", "", "189")
            ' The hit and row counts are fixed at 5 and 2 and do not depend on curHits. The
            ' DataArrays below still list every item of curHits.
            XMLSchreibe_DataField(w, "Number of Hits", "5", "70")
            XMLSchreibe_DataField(w, "Number of Rows", "2", "71")
            XMLSchreibe_DataField(w, "Sample Hits", "0", "73",, "1")
            XMLSchreibe_DataField(w, "Avoidance Move", "NO", "45",, "1")
            XMLSchreibe_DataField(w, "Avoidance Move Distance", "0", "79")
            XMLSchreibe_DataField(w, "Display Hits", "NO", "236",, "1")
            XMLSchreibe_DataField(w, "Display Contact Parameters", "NO", "607",, "1")
            XMLSchreibe_DataField(w, "Display Feature Parameters", "NO", "510",, "1")
            ' Each of the three arrays starts with the feature center or normal at ten decimals
            ' and no Index, then lists the hits at Index 1..n.
            XMLSchreibe_TheoreticalXYZForAutoFeature(w, curFeatCenter, curHits)
            XMLSchreibe_TheoreticalIJKForAutoFeature(w, curFeatNormalVector, curHits)
            XMLSchreibe_MeasuredXYZForAutoFeature(w, curFeatCenter, curHits)
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AutoSphereFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a CYLINDER (CONTACT) auto feature. Diameter, angles, hit counts, depth, offsets and
    ''' spacing are passed in as text. The target point is shifted from the center by the surface
    ''' thickness along the normal, which is reversed for two measuring strategies.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AutoCylinderFeature(ByRef w As XmlTextWriter,
          curFeatCenter As Point, curFeatNormalVector As Vektor3,
          curFeatOrientVector As Vektor3, curHits As List(Of VectorPoint),
          curID As String, curCSVFeature As ClsCSVFeature, sTheoDiam As String, sTheoLength As String, sStartAngle As String, sEndAngle As String, sNumberofHits As String,
          sNumberOfLevels As String, sDepth As String, sEndOffset As String, sSampleHits As String, sSpacer As String, Optional sRMeasArr As String() = Nothing)
        Try
            XMLSchreibe_CommandStart(w, "CYLINDER (CONTACT)", "616")
            Dim curThick = 0.0
            Dim SWIStart = curFeatCenter + curThick * curFeatNormalVector
            ' The thickness stays 0 unless the feature is flagged and Thick is not empty. CDbl
            ' then parses Thick with the current culture and throws on text that is not numeric.
            If curCSVFeature.IsMarkedForFlipVector AndAlso curCSVFeature.Thick <> String.Empty Then
                curThick = CDbl(curCSVFeature.Thick)
            End If


            Dim dflipNormals As Vektor3
            ' Only the strategies TELRILIN_LA and TELRILIN_LF reverse the shift direction. All
            ' others shift along the normal as given.
            Select Case curCSVFeature.GetMessStrategyName
                Case "TELRILIN_LA", "TELRILIN_LF"
                    dflipNormals = -curFeatNormalVector
                Case Else
                    dflipNormals = curFeatNormalVector
            End Select

            ' Target = center + normal * thickness. Example: center (0,0,0), normal (0,0,1),
            ' thickness 2 gives target (0,0,2). With TELRILIN_LA or TELRILIN_LF it gives (0,0,-2).
            Dim x = curFeatCenter.X + dflipNormals.I * curThick
            Dim y = curFeatCenter.Y + dflipNormals.J * curThick
            Dim z = curFeatCenter.Z + dflipNormals.K * curThick

            SWIStart = New Point(x, y, z)
            ' The theoretical and measured centers stay unshifted. Only the target point carries
            ' the thickness offset.
            XMLSchreibe_TheoreticalXYZ(m_XMLTextWriter, curFeatCenter)

            XMLSchreibe_TheoreticalIJK(m_XMLTextWriter, curFeatNormalVector)
            XMLSchreibe_AngleIJK(w, curFeatOrientVector)
            XMLSchreibe_DataField(w, "Theoretical Diameter", sTheoDiam, "34")
            XMLSchreibe_DataField(w, "Theoretical Length", "-0", "37")
            XMLSchreibe_MeasuredXYZ(m_XMLTextWriter, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatNormalVector)
            XMLSchreibe_DataField(w, "Measured Diameter", sTheoLength, "306")
            XMLSchreibe_DataField(w, "Measured Length", sTheoDiam, "29")
            XMLSchreibe_TargetXYZ(w, SWIStart)
            XMLSchreibe_TargetIJK(w, curFeatNormalVector)
            XMLSchreibe_DataField(w, "Use Theo's", "NO", "49",, "1")
            XMLSchreibe_DataField(w, "Start Angle", sStartAngle, "98")
            XMLSchreibe_DataField(w, "End Angle", sEndAngle, "99")
            XMLSchreibe_DataField(w, "Circular Moves", "YES", "42",, "2")
            XMLSchreibe_DataField(w, "Inner/Outer", "OUT", "40",, "1")
            XMLSchreibe_DataField(w, "Re-Measure", "NO", "48",, "1")
            XMLSchreibe_DataField(w, "Direction", "CCW", "793",, "1")
            XMLSchreibe_ReportVectorIJK(w, curFeatNormalVector)    'Report Vector
            XMLSchreibe_FeatureID(w, curID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_RMEASLines(w, sRMeasArr)
            XMLSchreibe_DataField(w, "Best Fit Math Type", "LEAST_SQR", "51",, "1")
            XMLSchreibe_DataField(w, "Noms Mode", "NOMINALS", "233",, "3")
            ' The thickness fields follow the same rule as the sphere: flagged with Thick gives
            ' ACTL_THICKNESS and Thick, flagged without Thick gives "0", unflagged gives
            ' THICKNESS_NONE and "0".
            If Not curCSVFeature.IsMarkedForFlipVector Then
                XMLSchreibe_DataField(w, "Surface Thickness Type", "THICKNESS_NONE", "41",, "3")
                XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
            Else
                XMLSchreibe_DataField(w, "Surface Thickness Type", "ACTL_THICKNESS", "41",, "2")
                If curCSVFeature.Thick = String.Empty Then
                    XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
                Else
                    XMLSchreibe_DataField(w, "Surface Thickness", curCSVFeature.Thick, "77")
                End If
            End If
            XMLSchreibe_DataField(w, "Auto Clear Plane", "", "234")
            XMLSchreibe_DataField(w, "Auto Wrist", "NO", "533",, "1")
            XMLSchreibe_DataField(w, "Auto Rotary Table", "", "831")
            XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
            XMLSchreibe_DataField(w, "Void Detection", "NO", "512",, "1")
            XMLSchreibe_DataField(w, "Graphic Analysis", "NO", "162",, "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP", "NO", "287",, "1")
            XMLSchreibe_DataField(w, "Feature Locator BMP File", "", "152")
            XMLSchreibe_DataField(w, "Feature Locator WAV", "NO", "288",, "1")
            XMLSchreibe_DataField(w, "Feature Locator WAV File", "", "322")
            XMLSchreibe_DataField(w, "Feature Locator Text", "", "189")
            ' Hit count, rows, depth, end offset, sample hits and spacer are passed through
            ' unchanged from the parameters.
            XMLSchreibe_DataField(w, "Number of Hits", sNumberofHits, "70")
            XMLSchreibe_DataField(w, "Number of Rows", sNumberOfLevels, "71")
            XMLSchreibe_DataField(w, "Depth", sDepth, "78")
            XMLSchreibe_DataField(w, "End Offset", sEndOffset, "787")
            XMLSchreibe_DataField(w, "Pitch", "0", "76")
            XMLSchreibe_DataField(w, "Sample Hits", sSampleHits, "73")
            XMLSchreibe_DataField(w, "Spacer", sSpacer, "75")
            XMLSchreibe_DataField(w, "Avoidance Move", "0", "45",, "1")
            XMLSchreibe_DataField(w, "Avoidance Move Distance", "0", "79")
            XMLSchreibe_DataField(w, "Find Hole", "DISABLED", "47",, "1")
            XMLSchreibe_DataField(w, "On Error Read Position", "NO", "461",, "1")
            XMLSchreibe_DataField(w, "Read Position", "NO", "46",, "1")
            XMLSchreibe_DataField(w, "Display Hits", "NO", "236",, "1")
            XMLSchreibe_DataField(w, "Display Contact Parameters", "NO", "607",, "1")
            XMLSchreibe_DataField(w, "Display Feature Parameters", "NO", "510",, "1")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AutoCylinderFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a CONE (CONTACT) auto feature. Its diameter, length, angle and hit settings are
    ''' passed in as text, and the target point is always shifted against the normal by the surface
    ''' thickness.
    ''' </summary>
    Public Shared Sub XMLSchreibe_AutoConeFeature(ByRef w As XmlTextWriter, curFeatCenter As Point,
          curFeatNormalVector As Vektor3, curFeatOrientVector As Vektor3,
          curHits As List(Of VectorPoint), curID As String, curCSVFeature As ClsCSVFeature, sTheoDiam As String, sTheoLength As String, sStartAngle As String, sEndAngle As String, sNumberofHits As String,
          sNumberOfLevels As String, sDepth As String, sEndOffset As String, sSampleHits As String, sSpacer As String, sAngle As String,
          Optional sRMeasArr As String() = Nothing)
        Try
            With w

                XMLSchreibe_CommandStart(m_XMLTextWriter, "CONE (CONTACT)", "615")
                Dim curThick = 0.0
                Dim SWIStart = curFeatCenter + curThick * curFeatNormalVector
                ' The shift always uses the reversed normal, whatever the measuring strategy,
                ' unlike the cylinder writer.
                Dim InvertedFeatNormalVector As Vektor3 = -curFeatNormalVector
                If curCSVFeature.IsMarkedForFlipVector AndAlso curCSVFeature.Thick <> String.Empty Then
                    curThick = CDbl(curCSVFeature.Thick)
                End If
                ' Target = center minus normal times thickness. A center at (0,0,0) with normal
                ' (0,0,1) and Thick "2" on a flagged feature gives a target of (0,0,-2).
                Dim x = curFeatCenter.X + InvertedFeatNormalVector.I * curThick
                Dim y = curFeatCenter.Y + InvertedFeatNormalVector.J * curThick
                Dim z = curFeatCenter.Z + InvertedFeatNormalVector.K * curThick

                SWIStart = New Point(x, y, z)
                XMLSchreibe_TheoreticalXYZ(m_XMLTextWriter, curFeatCenter)

                XMLSchreibe_TheoreticalIJK(m_XMLTextWriter, curFeatNormalVector)
                XMLSchreibe_AngleIJK(m_XMLTextWriter, curFeatOrientVector)
                XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Diameter", sTheoDiam, "34")
                XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Length", sTheoLength, "37")
                XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Angle", sAngle, "38")
                XMLSchreibe_MeasuredXYZ(m_XMLTextWriter, curFeatCenter)
                XMLSchreibe_MeasuredIJK(w, curFeatNormalVector)
                XMLSchreibe_DataField(m_XMLTextWriter, "Measured Diameter", sTheoDiam, "29")
                XMLSchreibe_DataField(m_XMLTextWriter, "Measured Length", sTheoLength, "306")
                XMLSchreibe_DataField(m_XMLTextWriter, "Measured Angle", sAngle, "30")
                XMLSchreibe_TargetXYZ(m_XMLTextWriter, SWIStart)
                XMLSchreibe_TargetIJK(m_XMLTextWriter, curFeatNormalVector)
                XMLSchreibe_DataField(m_XMLTextWriter, "Start Angle", sStartAngle, "98")
                XMLSchreibe_DataField(m_XMLTextWriter, "End Angle", sEndAngle, "99")
                XMLSchreibe_DataField(m_XMLTextWriter, "Circular Moves", "YES", "42",, "2")
                XMLSchreibe_DataField(m_XMLTextWriter, "Inner/Outer", "OUT", "40",, "1")
                XMLSchreibe_ReportVectorIJK(m_XMLTextWriter, curFeatNormalVector)    'Report Vector
                XMLSchreibe_FeatureID(m_XMLTextWriter, curID)
                XMLSchreibe_DataField(m_XMLTextWriter, "Coordinate Type", "CARTESIAN", "39",, "1")
                XMLSchreibe_RMEASLines(m_XMLTextWriter, sRMeasArr)
                XMLSchreibe_DataField(m_XMLTextWriter, "Best Fit Math Type", "LEAST_SQR", "51",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Noms Mode", "NOMINALS", "233",, "3")
                ' For a flagged feature the thickness is written negated, so Thick "2" gives "-2".
                ' An empty Thick leaves curThick at 0 and writes "0".
                If Not curCSVFeature.IsMarkedForFlipVector Then
                    XMLSchreibe_DataField(w, "Surface Thickness Type", "THICKNESS_NONE", "41",, "3")
                    XMLSchreibe_DataField(w, "Surface Thickness", "0", "77")
                Else
                    XMLSchreibe_DataField(w, "Surface Thickness Type", "ACTL_THICKNESS", "41",, "2")
                    If curCSVFeature.IsMarkedForFlipVector Then
                        curThick = curThick * -1.0
                    End If
                    XMLSchreibe_DataField(w, "Surface Thickness", curThick.ToString, "77")
                End If
                XMLSchreibe_DataField(m_XMLTextWriter, "Auto Clear Plane", "", "234")
                XMLSchreibe_DataField(m_XMLTextWriter, "Auto Wrist", "NO", "533",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Auto Rotary Table", "", "831")
                XMLSchreibe_DataField(w, "Manual Pre-Position", "", "534")
                XMLSchreibe_DataField(m_XMLTextWriter, "Void Detection", "NO", "512",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Graphic Analysis", "NO", "162",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Feature Locator BMP", "NO", "287",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Feature Locator BMP File", "", "152")
                XMLSchreibe_DataField(m_XMLTextWriter, "Feature Locator WAV", "NO", "288",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Feature Locator WAV File", "", "322")
                XMLSchreibe_DataField(m_XMLTextWriter, "Feature Locator Text", "", "189")
                XMLSchreibe_DataField(m_XMLTextWriter, "Number of Hits", sNumberofHits, "70")
                XMLSchreibe_DataField(m_XMLTextWriter, "Number of Rows", sNumberOfLevels, "71")
                XMLSchreibe_DataField(m_XMLTextWriter, "Depth", sDepth, "78")
                XMLSchreibe_DataField(m_XMLTextWriter, "End Offset", sEndOffset, "787")
                XMLSchreibe_DataField(m_XMLTextWriter, "Pitch", "0", "76")
                XMLSchreibe_DataField(m_XMLTextWriter, "Sample Hits", sSampleHits, "73")
                XMLSchreibe_DataField(m_XMLTextWriter, "Spacer", sSpacer, "75")
                XMLSchreibe_DataField(m_XMLTextWriter, "Avoidance Move", "NO", "45",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Avoidance Move Distance", "0", "79")
                XMLSchreibe_DataField(m_XMLTextWriter, "On Error Read Position", "NO", "461",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Read Position", "NO", "46",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Display Hits", "NO", "236",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Display Contact Parameters", "NO", "607",, "1")
                XMLSchreibe_DataField(m_XMLTextWriter, "Display Feature Parameters", "NO", "510",, "1")
                ' Closes the CONE command opened at the top of this method.
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_AutoCylinderFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Theoretical X, Y and Z arrays (DTN 7 to 9) with the center first and then each
    ''' hit position.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalXYZForAutoFeature(ByRef w As XmlTextWriter, curFeatCenter As Point, curVPs As List(Of VectorPoint))
        Try
            XMLSchreibe_DataArrayXYZForAutoFeature(w, curFeatCenter, curVPs, "Theoretical",
                                                   "7", "8", "9")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalXYZForAutoFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Theoretical I, J and K arrays (DTN 16 to 18) with the feature vector first and
    ''' then each hit vector.
    ''' </summary>
    Public Shared Sub XMLSchreibe_TheoreticalIJKForAutoFeature(ByRef w As XmlTextWriter, curVector As Vektor3, curVPs As List(Of VectorPoint))
        Try
            XMLSchreibe_DataArrayIJKForAutoFeature(w, curVector, curVPs, "Theoretical",
                                                   "16", "17", "18")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_TheoreticalIJKForAutoFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Measured X, Y and Z arrays (DTN 22 to 24) in the same layout as the theoretical
    ''' arrays.
    ''' </summary>
    Public Shared Sub XMLSchreibe_MeasuredXYZForAutoFeature(ByRef w As XmlTextWriter, curFeatCenter As Point, curVPs As List(Of VectorPoint))
        Try
            XMLSchreibe_DataArrayXYZForAutoFeature(w, curFeatCenter, curVPs, "Measured",
                                                   "22", "23", "24")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_MeasuredXYZForAutoFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes three DataArrays, one per coordinate. Each begins with the feature center and
    ''' continues with the matching coordinate of every hit. The description is sCoordinatesOf plus
    ''' " X", " Y" or " Z".
    ''' </summary>
    Public Shared Sub XMLSchreibe_DataArrayXYZForAutoFeature(ByRef w As XmlTextWriter,
        curFeatCenter As Point, curVPs As List(Of VectorPoint), sCoordinatesOf As String,
        sCNT_X As String, sCNT_Y As String, sCNT_Z As String)
        Try
            Dim sDescriptionX As String = sCoordinatesOf & " X"
            Dim sDescriptionY As String = sCoordinatesOf & " Y"
            Dim sDescriptionZ As String = sCoordinatesOf & " Z"
            With w
                'X-Werte
                .WriteStartElement("DataArray")
                ' The center is written at ten decimals with no Index. For example, 1.5 becomes
                ' "1.5000000000".
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionX, curFeatCenter.X.ToString("F10"), sCNT_X)
                ' Hits get Index 1..n in list order and use the default Double.ToString, so their
                ' precision differs from the center's. Two hits give indices 1 and 2 after the
                ' unindexed center.
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionX, curVPs(i).Point.X.ToString, sCNT_X, (i + 1).ToString)
                Next
                .WriteEndElement()
                'Y-Werte
                .WriteStartElement("DataArray")
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionY, curFeatCenter.Y.ToString("F10"), sCNT_Y)
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionY, curVPs(i).Point.Y.ToString, sCNT_Y, (i + 1).ToString)
                Next
                .WriteEndElement()
                'Z-Werte
                .WriteStartElement("DataArray")
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionZ, curFeatCenter.Z.ToString("F10"), sCNT_Z)
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionZ, curVPs(i).Point.Z.ToString, sCNT_Z, (i + 1).ToString)
                Next
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_DataArrayForAutoFeature")
        End Try
    End Sub

    ''' <summary>
    ''' The direction counterpart of the XYZ arrays: three DataArrays with " I", " J" and " K"
    ''' descriptions. Each starts with the feature vector at ten decimals and no Index, then lists
    ''' each hit vector at Index 1..n.
    ''' </summary>
    Public Shared Sub XMLSchreibe_DataArrayIJKForAutoFeature(ByRef w As XmlTextWriter,
        curFeatVector As Vektor3, curVPs As List(Of VectorPoint), sCoordinatesOf As String,
        sCNT_X As String, sCNT_Y As String, sCNT_Z As String)
        Try
            Dim sDescriptionX As String = sCoordinatesOf & " I"
            Dim sDescriptionY As String = sCoordinatesOf & " J"
            Dim sDescriptionZ As String = sCoordinatesOf & " K"
            With w
                'X-Werte
                .WriteStartElement("DataArray")
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionX, curFeatVector.I.ToString("F10"), sCNT_X)
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionX, curVPs(i).Vector.I.ToString, sCNT_X, (i + 1).ToString)
                Next
                .WriteEndElement()
                'Y-Werte
                .WriteStartElement("DataArray")
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionY, curFeatVector.J.ToString("F10"), sCNT_Y)
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionY, curVPs(i).Vector.J.ToString, sCNT_Y, (i + 1).ToString)
                Next
                .WriteEndElement()
                'Z-Werte
                .WriteStartElement("DataArray")
                XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionZ, curFeatVector.K.ToString("F10"), sCNT_Z)
                For i = 0 To curVPs.Count - 1
                    XMLSchreibe_DataField(m_XMLTextWriter, sDescriptionZ, curVPs(i).Vector.K.ToString, sCNT_Z, (i + 1).ToString)
                Next
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_DataArrayIJKForAutoFeature")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three relative-measure reference fields (DTN 524 to 526). Nothing is replaced by
    ''' three "&lt;Current Alignment&gt;" entries. A shorter array throws, and the catch reports it.
    ''' </summary>
    Public Shared Sub XMLSchreibe_RMEASLines(ByRef w As XmlTextWriter, sRMeasArr As String())
        Try
            If sRMeasArr Is Nothing Then
                sRMeasArr = New String() {"<Current Alignment>", "<Current Alignment>", "<Current Alignment>"}
            End If
            XMLSchreibe_DataField(w, "Relative Measure Feature X", sRMeasArr(0), "524")
            XMLSchreibe_DataField(w, "Relative Measure Feature Y", sRMeasArr(1), "525")
            XMLSchreibe_DataField(w, "Relative Measure Feature Z", sRMeasArr(2), "526")
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_RMEASLines")
        End Try
    End Sub
    ''' <summary>
    ''' Writes a constructed projection circle from a circle and a plane. The given center, normal
    ''' and diameter fill both the theoretical and measured values, and it is marked IN with
    ''' user-specified theoreticals.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedProjectionCircle(ByRef w As XmlTextWriter, Center As Point, NormalVector As Vektor3, sIDCircleToProject As String, sIDProjectionPlane As String,
                                                              sConstCircleID As String, sDiam As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Projection Circle", "522")
            XMLSchreibe_TheoreticalXYZ(w, Center)
            XMLSchreibe_TheoreticalIJK(w, NormalVector)
            XMLSchreibe_DataField(w, "Theoretical Diameter", sDiam, "34")
            XMLSchreibe_MeasuredXYZ(w, Center)
            XMLSchreibe_MeasuredIJK(w, NormalVector)
            XMLSchreibe_DataField(w, "Measured Diameter", sDiam, "29")
            XMLSchreibe_FeatureID(w, sConstCircleID)
            ' The references are in a fixed order: the circle to project at Index 1, then the
            ' projection plane at Index 2.
            Dim sRefArr = New String() {sIDCircleToProject, sIDProjectionPlane}
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "IN", "40",, "2")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedProjectionCircle")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed midpoint of two references, with the given point and vector as both
    ''' theoretical and measured values and user-specified theoreticals.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedMidPoint(ByRef w As XmlTextWriter, MidPoint As Point, MidVector As Vektor3, sRefID_1 As String, sRefID_2 As String, sMidID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Mid Point", "513")
            XMLSchreibe_TheoreticalXYZ(w, MidPoint)
            XMLSchreibe_TheoreticalIJK(w, MidVector)
            XMLSchreibe_MeasuredXYZ(w, MidPoint)
            XMLSchreibe_MeasuredIJK(w, MidVector)
            XMLSchreibe_FeatureID(w, sMidID)
            Dim sRefArr = New String() {sRefID_1, sRefID_2}
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen

            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedMidPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed projection point. The point to project is at Index 1 and the plane at
    ''' Index 2, and the given plane center and vector fill the theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedProjectionPoint(ByRef w As XmlTextWriter, PlaneCenter As Point, PlaneVector As Vektor3, sIDPointToProject As String, sIDProjectionPlane As String, sConstPointID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Projection Point", "512")
            XMLSchreibe_TheoreticalXYZ(w, PlaneCenter)
            XMLSchreibe_TheoreticalIJK(w, PlaneVector)
            XMLSchreibe_MeasuredXYZ(w, PlaneCenter)
            XMLSchreibe_MeasuredIJK(w, PlaneVector)
            XMLSchreibe_FeatureID(w, sConstPointID)
            Dim sRefArr = New String() {sIDPointToProject, sIDProjectionPlane}
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedProjectionPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed projection round slot. The slot length fills the major axis fields and
    ''' the width the minor axis fields, and the slot vector is written next to the normal. The
    ''' references are the slot to project, then the plane.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedProjectionRoundSlot(ByRef w As XmlTextWriter, Center As Point, NormalVector As Vektor3, SlotVector As Vektor3, sIDRoundSlotToProject As String, sIDProjectionPlane As String,
                                                                 sConstRoundSlotID As String, sLenght As String, sWidth As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Projection Round Slot", "508")
            XMLSchreibe_FeatureID(w, sConstRoundSlotID)
            XMLSchreibe_TheoreticalXYZ(w, Center)
            XMLSchreibe_TheoreticalIJK(w, NormalVector)
            XMLSchreibe_DataField(w, "Theoretical Major Axis", sLenght, "36")
            XMLSchreibe_DataField(w, "Theoretical Minor Axis", sWidth, "35")
            XMLSchreibe_TheoreticalSlotIJK(w, SlotVector)
            XMLSchreibe_MeasuredXYZ(w, Center)
            XMLSchreibe_MeasuredIJK(w, NormalVector)
            XMLSchreibe_DataField(w, "Measured Major Axis", sLenght, "28")
            XMLSchreibe_DataField(w, "Measured Minor Axis", sWidth, "316")
            XMLSchreibe_MeasuredSlotIJK(w, SlotVector)
            XMLSchreibe_FeatureID(w, sConstRoundSlotID)
            Dim sRefArr = New String() {sIDRoundSlotToProject, sIDProjectionPlane}
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "IN", "40",, "2")
            XMLSchreibe_DataField(w, "User Specified Theos", "Yes", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedProjectionRoundSlot")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the reference Ids in a DataArray with Index 1..n in array order, so {"A","B","C"}
    ''' gives indices 1, 2 and 3. Unlike XMLSchreibe_StartAlignment, a single Id is still written
    ''' inside an array.
    ''' </summary>
    Public Shared Sub XMLSchreibe_DataArrayWithReferenceIDs(ByRef w As XmlTextWriter, sRefIDs As String())
        Try
            With w
                .WriteStartElement("DataArray")
                For i As Integer = 0 To sRefIDs.Count - 1
                    XMLSchreibe_DataField(w, "Reference Id", sRefIDs(i), "3", (i + 1).ToString)
                Next
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_DataArrayWithReferenceIDs")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed 3D least-squares best-fit circle over the listed references, marked IN,
    ''' with user-specified theoreticals and with outlier removal and filtering off. The center,
    ''' vector and diameter fill both the theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedBestFitCircle(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, curFeatDiam As String, sRefIDArr As String(), sFeatID As String)
        Try
            Dim curNormal As Vektor3 = New Vektor3(0, 0, 1)
            XMLSchreibe_CommandStart(w, "Constructed Best Fit Circle", "521")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_DataField(w, "Theoretical Diameter", curFeatDiam, "34")
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_DataField(w, "Measured Diameter", curFeatDiam, "29")
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "IN", "40",, "2")
            XMLSchreibe_DataField(w, "2D/3D Type", "3D", "131",, "2")
            XMLSchreibe_DataField(w, "Best Fit Math Type", "LEAST_SQR", "51",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_DataField(w, "Use Outlier Removal", "OFF", "145",, "1")
            XMLSchreibe_DataField(w, "Outlier Std Dev Multiplier", "3", "137") 'Estimate With ?
            XMLSchreibe_DataField(w, "Use Filter", "OFF", "431",, "1")
            XMLSchreibe_DataField(w, "Cutoff Frequency (UPR)", "0", "83") 'Actuals Cutoff
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedBestFitCircle")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed bounded 3D best-fit line through two references. Its direction and
    ''' length are computed from the start and end points, and the surface vector is fixed at
    ''' (0,0,1).
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedBestFitLine(ByRef w As XmlTextWriter, StartPoint As Point, EndPoint As Point, sRefID_1 As String, sRefID_2 As String, sConstLineID As String)
        Try
            Dim curNormal As Vektor3 = New Vektor3(0, 0, 1)
            Dim VectorP1P0 As Vektor3 = New Vektor3
            ' The direction runs from start to end. A start of (0,0,0) and an end of (3,4,0) give
            ' the vector (3,4,0), a length of 5 and, after normalizing, a theoretical direction of
            ' (0.6,0.8,0).
            VectorP1P0 = (EndPoint - StartPoint).ToVector
            Dim iLenght = VectorP1P0.Lenght
            XMLSchreibe_CommandStart(w, "Constructed Best Fit Line", "541")
            XMLSchreibe_TheoreticalStartXYZ(w, StartPoint)
            XMLSchreibe_TheoreticalEndXYZ(w, EndPoint)
            XMLSchreibe_TheoreticalIJK(w, VectorP1P0.Normalize)
            XMLSchreibe_SurfaceVectorIJK(w, curNormal)  'Surface Vector
            XMLSchreibe_DataField(w, "Theoretical Length", iLenght.ToString, "36")
            XMLSchreibe_MeasuredStartXYZ(w, StartPoint)
            XMLSchreibe_MeasuredEndXYZ(w, EndPoint)
            XMLSchreibe_MeasuredIJK(w, VectorP1P0)
            XMLSchreibe_DataField(w, "Measured Length", iLenght.ToString, "28")
            Dim sRefArr = New String() {sRefID_1, sRefID_2}
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefArr)
            XMLSchreibe_FeatureID(w, sConstLineID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Bound Type", "BOUNDED", "50",, "2")
            XMLSchreibe_DataField(w, "2D/3D Type", "3D", "131",, "2")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_DataField(w, "Use Outlier Removal", "OFF", "145",, "1")
            XMLSchreibe_DataField(w, "Outlier Std Dev Multiplier", "3", "137") 'Estimate With ?
            XMLSchreibe_DataField(w, "Use Filter", "OFF", "431",, "1")
            XMLSchreibe_DataField(w, "Cutoff Wavelength", "0", "83") 'Actuals Cutoff Frequency (UPR)
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedBestFitLine")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed 3D best-fit round slot. References come first, then the center, normal,
    ''' length (major axis), width (minor axis) and slot vector as both theoretical and measured
    ''' values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedBestFitRoundSlot(ByRef w As XmlTextWriter, curFeatCenter As Point, curNormalVector As Vektor3, curSlotVector As Vektor3, curFeatLength As String, curFeatWidth As String, sRefIDArr As String(), sFeatID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Best Fit Round Slot", "506")
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curNormalVector)
            XMLSchreibe_DataField(w, "Theoretical Major Axis", curFeatLength, "36")
            XMLSchreibe_DataField(w, "Theoretical Minor Axis", curFeatWidth, "35")
            XMLSchreibe_TheoreticalSlotIJK(w, curSlotVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curNormalVector)
            XMLSchreibe_DataField(w, "Measured Major Axis", curFeatLength, "28")
            XMLSchreibe_DataField(w, "Measured Minor Axis", curFeatWidth, "316")
            XMLSchreibe_MeasuredSlotIJK(w, curSlotVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "IN", "40",, "2")
            XMLSchreibe_DataField(w, "2D/3D Type", "3D", "131",, "2")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedBestFitRoundSlot")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed best-fit square slot with only its references, Id, IN, 3D and
    ''' user-specified theoreticals. No center, vector or size fields are written.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedBestFitSquareSlot(ByRef w As XmlTextWriter, curFeatCenter As Point, curNormalVector As Vektor3, curSlotVector As Vektor3, curFeatLength As String, curFeatWidth As String, sRefIDArr As String(), sFeatID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Best Fit Square Slot", "590")
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "IN", "40",, "2")
            XMLSchreibe_DataField(w, "2D/3D Type", "3D", "131",, "2")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedBestFitSquareSlot")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an unbounded constructed cast line from one reference. The end point lies one unit
    ''' from the center along the vector.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedCastLine(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, sRefFeatID As String, sFeatID As String)
        Try
            Dim iLenght As Integer = 1
            Dim Point_End As Point = New Point
            ' With a length of 1 the end is center plus vector, so a center of (1,2,3) and a
            ' vector of (0,0,1) give an end of (1,2,4).
            Point_End = curFeatCenter + iLenght * curFeatVector
            XMLSchreibe_CommandStart(w, "Constructed Cast Line", "545")
            XMLSchreibe_TheoreticalStartXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalEndXYZ(w, Point_End)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_SurfaceVectorIJK(w, curFeatVector)  'Surface Vector
            XMLSchreibe_DataField(w, "Theoretical Length", iLenght.ToString, "36")
            XMLSchreibe_MeasuredStartXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredEndXYZ(w, Point_End)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Reference Id", sRefFeatID, "3")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Bound Type", "UNBOUNDED", "50",, "1")
            XMLSchreibe_DataField(w, "Inputs", "DEPENDENT", "65",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedCastLine")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed cast point from one reference. The reference is a plain Reference Id
    ''' field, not a DataArray, and the center and vector fill both the theoretical and measured
    ''' values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedCastPoint(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, sRefFeatID As String, sFeatID As String)

        Try
            XMLSchreibe_CommandStart(w, "Constructed Cast Point", "517")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Reference Id", sRefFeatID, "3")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedCastPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed intersection point of the listed references, with the given point and
    ''' vector as both theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedIntersectionPoint(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, sRefIDArr As String(), sFeatID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Intersection Point", "516")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2") 'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedCastPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed parallel plane over the listed references, shown as a TRIANGLE, with
    ''' the given center and vector as both theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedParallelPlane(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, sRefIDArr As String(), sFeatID As String)

        Try
            XMLSchreibe_CommandStart(w, "Constructed Parallel Plane", "578")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Display Type", "TRIANGLE", "185",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedParallelPlane")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed alignment plane whose Axis field follows the shared
    ''' m_FeaturePCDLevelAxis through the signed-axis table. The center and vector fill both the
    ''' theoretical and measured values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedAlignmentPlane(ByRef w As XmlTextWriter, curFeatCenter As Point, curFeatVector As Vektor3, sID As String)
        Try
            ' ZPLUS with ToggleIndex 1 is the starting value, so a level axis outside the six
            ' cases still writes a valid axis.
            Dim sAchse As String = "ZPLUS"
            Dim sDescriptionAchse As String = "1"
            Select Case m_FeaturePCDLevelAxis
                Case ENUM_AXIS_TYPE.OBJMINX
                    sAchse = "XMINUS"
                    sDescriptionAchse = "5"
                Case ENUM_AXIS_TYPE.OBJPLX
                    sAchse = "XPLUS"
                    sDescriptionAchse = "2"
                Case ENUM_AXIS_TYPE.OBJMINY
                    sAchse = "YMINUS"
                    sDescriptionAchse = "6"
                Case ENUM_AXIS_TYPE.OBJPLY
                    sAchse = "YPLUS"
                    sDescriptionAchse = "3"
                Case ENUM_AXIS_TYPE.OBJMINZ
                    sAchse = "ZMINUS"
                    sDescriptionAchse = "4"
                Case ENUM_AXIS_TYPE.OBJPLZ
                    sAchse = "ZPLUS"
                    sDescriptionAchse = "1"
            End Select
            XMLSchreibe_CommandStart(w, "Constructed Alignment Plane", "576")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Axis", sAchse, "132",, sDescriptionAchse)
            XMLSchreibe_DataField(w, "Display Type", "TRIANGLE", "185",, "1")
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedParallelPlane")
        End Try
    End Sub


    ''' <summary>
    ''' Writes a constructed pierce point from the listed references. Coordinate Type is written
    ''' before the reference array, unlike most other constructed writers.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedPiercePoint(ByRef w As XmlTextWriter,
                                curFeatCenter As Point, curFeatVector As Vektor3,
                                sRefIDArr As String(), sFeatID As String)
        Try

            XMLSchreibe_CommandStart(w, "Constructed Pierce Point", "515")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataArrayWithReferenceIDs(w, sRefIDArr)
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedPiercePoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a constructed offset point from one reference. The offsets are listed in a DataArray
    ''' with Index 1..n in array order.
    ''' </summary>
    Public Shared Sub XMLSchreibe_ConstructedOffsetPoint(ByRef w As XmlTextWriter,
        curFeatCenter As Point, curFeatVector As Vektor3,
        sOffsetArr As String(), sRefFeatID As String, sFeatID As String)
        Try
            XMLSchreibe_CommandStart(w, "Constructed Offset Point", "511")
            XMLSchreibe_TheoreticalXYZ(w, curFeatCenter)
            XMLSchreibe_TheoreticalIJK(w, curFeatVector)
            XMLSchreibe_MeasuredXYZ(w, curFeatCenter)
            XMLSchreibe_MeasuredIJK(w, curFeatVector)
            XMLSchreibe_FeatureID(w, sFeatID)
            ' The single reference carries Index "1" even though it is not inside a DataArray.
            XMLSchreibe_DataField(w, "Reference Id", sRefFeatID, "3", "1")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            w.WriteStartElement("DataArray")
            ' The offsets are written in array order, so {"1","2","3"} gives Offset indices 1, 2
            ' and 3.
            For i As Integer = 0 To sOffsetArr.Count - 1
                XMLSchreibe_DataField(m_XMLTextWriter, "Offset", sOffsetArr(i), "74", (i + 1).ToString)
            Next
            w.WriteEndElement()
            XMLSchreibe_DataField(w, "User Specified Theos", "YES", "794",, "2")   'EntityIsMovedByAverageHitRadius, dann diese zeile löschen oder auf no stellen
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_ConstructedOffsetPoint")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Set Active Workplane command. The workplane name is written as given, and its
    ''' ToggleIndex comes from the signed-axis table.
    ''' </summary>
    Public Shared Sub XMLSchreibe_SetActiveWorkplane(ByRef w As XmlTextWriter, sWorkplane As String)

        Try
            ' An unknown name keeps ToggleIndex "1" but is still written as the Value.
            Dim sAxis As String = "1"
            Select Case sWorkplane
                Case "XMINUS"
                    sAxis = "5"
                Case "YMINUS"
                    sAxis = "6"
                Case "ZMINUS"
                    sAxis = "4"
                Case "XPLUS"
                    sAxis = "2"
                Case "YPLUS"
                    sAxis = "3"
                Case "ZPLUS"
                    sAxis = "1"
            End Select
            XMLSchreibe_CommandStart(w, "Set Active Workplane", "21")
            XMLSchreibe_DataField(w, "Workplane", sWorkplane, "154",, sAxis)
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_SetActiveWorkplane")
        End Try

    End Sub

    ''' <summary>
    ''' Writes a Generic Feature of type PLANE (ToggleIndex 2) with DEPENDENT alignment. The same
    ''' center is used for both the first and second points, theoretical and measured, and
    ''' Inner/Outer is empty.
    ''' </summary>
    Public Shared Sub XMLSchreibe_GenericPlaneFeature(ByRef w As XmlTextWriter, PlaneCenter As Point, PlaneVector As Vektor3, sPlaneID As String)
        Try
            XMLSchreibe_CommandStart(w, "Generic Feature", "597")
            XMLSchreibe_TheoreticalXYZ(w, PlaneCenter)
            XMLSchreibe_TheoreticalXYZ_2(w, PlaneCenter)
            XMLSchreibe_TheoreticalIJK(w, PlaneVector)
            XMLSchreibe_MeasuredXYZ(w, PlaneCenter)
            XMLSchreibe_MeasuredXYZ_2(w, PlaneCenter)
            XMLSchreibe_MeasuredIJK(w, PlaneVector)
            XMLSchreibe_FeatureID(w, sPlaneID)
            XMLSchreibe_DataField(w, "Generic Feature Type", "PLANE", "63",, "2")
            XMLSchreibe_DataField(w, "Generic Alignment Type", "DEPENDENT", "64",, "1")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "", "40")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_GenericPlaneFeature")
        End Try

    End Sub

    ''' <summary>
    ''' Writes a Generic Feature of type CIRCLE (ToggleIndex 4). Optional expressions can tie the
    ''' position and diameter to other values.
    ''' </summary>
    Public Shared Sub XMLSchreibe_GenericCircleFeature(ByRef w As XmlTextWriter, sID As String, sDiameter As String, Center As Point, Vector As Vektor3,
                    Optional sExpressionX As String = Nothing,
                    Optional sExpressionY As String = Nothing,
                    Optional sExpressionZ As String = Nothing,
                    Optional sExpressionD As String = Nothing)
        Try
            XMLSchreibe_CommandStart(w, "Generic Feature", "597")
            XMLSchreibe_TheoreticalXYZ(w, Center, sExpressionX, sExpressionY, sExpressionZ)
            XMLSchreibe_TheoreticalXYZ_2(w, Center)
            XMLSchreibe_TheoreticalIJK(w, Vector)
            ' The diameter expression is written unchanged. Only the X, Y and Z expressions get
            ' ".NOM" or ".MEAS" added in the XYZ writers.
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Diameter", sDiameter, "34",
                                  , , sExpressionD)
            XMLSchreibe_MeasuredXYZ(w, Center, sExpressionX, sExpressionY, sExpressionZ)
            XMLSchreibe_MeasuredXYZ_2(w, Center)
            XMLSchreibe_MeasuredIJK(w, Vector)
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Diameter", sDiameter, "29",
                                  , , sExpressionD)
            XMLSchreibe_FeatureID(w, sID)
            XMLSchreibe_DataField(w, "Generic Feature Type", "CIRCLE", "63",, "4")
            XMLSchreibe_DataField(w, "Generic Alignment Type", "DEPENDENT", "64",, "1")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "", "40")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_GenericCircleFeature")
        End Try
    End Sub


    ''' <summary>
    ''' Writes the same Generic Feature as XMLSchreibe_GenericCircleFeature. sType does not change
    ''' the output, and the feature type field is CIRCLE with ToggleIndex 4 for every value.
    ''' </summary>
    Public Shared Sub XMLSchreibe_GenericFeature(ByRef w As XmlTextWriter, sID As String, sType As String, sDiameter As String, Center As Point, Vector As Vektor3,
                Optional sExpressionX As String = Nothing,
                Optional sExpressionY As String = Nothing,
                Optional sExpressionZ As String = Nothing,
                Optional sExpressionD As String = Nothing)
        Try
            Select Case sType
                Case "POINT"
            End Select

            XMLSchreibe_CommandStart(w, "Generic Feature", "597")
            XMLSchreibe_TheoreticalXYZ(w, Center, sExpressionX, sExpressionY, sExpressionZ)
            XMLSchreibe_TheoreticalXYZ_2(w, Center)
            XMLSchreibe_TheoreticalIJK(w, Vector)
            XMLSchreibe_DataField(m_XMLTextWriter, "Theoretical Diameter", sDiameter, "34",
                                  , , sExpressionD)
            XMLSchreibe_MeasuredXYZ(w, Center, sExpressionX, sExpressionY, sExpressionZ)
            XMLSchreibe_MeasuredXYZ_2(w, Center)
            XMLSchreibe_MeasuredIJK(w, Vector)
            XMLSchreibe_DataField(m_XMLTextWriter, "Measured Diameter", sDiameter, "29",
                                  , , sExpressionD)
            XMLSchreibe_FeatureID(w, sID)
            XMLSchreibe_DataField(w, "Generic Feature Type", "CIRCLE", "63",, "4")
            XMLSchreibe_DataField(w, "Generic Alignment Type", "DEPENDENT", "64",, "1")
            XMLSchreibe_DataField(w, "Coordinate Type", "CARTESIAN", "39",, "1")
            XMLSchreibe_DataField(w, "Inner/Outer", "", "40")
            XMLSchreibe_CommandEnd(w)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_GenericCircleFeature")
        End Try
    End Sub

#End Region

#Region "Grundlegende Datenpaket-Befehle"

    ''' <summary>
    ''' Writes one DataField element, the building block of every command. Attributes always appear
    ''' in this order: Description, Value, Expression, DTN, Index, ToggleIndex.
    ''' </summary>
    Public Shared Sub XMLSchreibe_DataField(ByRef w As XmlTextWriter, _
             curDescription As String,
             curValue As String,
             curDTN As String,
             Optional curIndex As String = Nothing,
             Optional curToggleIndex As String = Nothing,
             Optional sExpression As String = Nothing)
        Try
            With w
                .WriteStartElement("DataField")
                ' Each optional attribute is written only when its argument is not Nothing. An
                ' empty string still writes the attribute with an empty value.
                If curDescription IsNot Nothing Then .WriteAttributeString("Description", curDescription)
                If curValue IsNot Nothing Then .WriteAttributeString("Value", curValue)
                If sExpression IsNot Nothing Then .WriteAttributeString("Expression", sExpression)
                ' DTN is written in every case, so each field carries its type code even when it
                ' has no value.
                .WriteAttributeString("DTN", curDTN)
                If curIndex IsNot Nothing Then .WriteAttributeString("Index", curIndex)
                If curToggleIndex IsNot Nothing Then .WriteAttributeString("ToggleIndex", curToggleIndex)
                .WriteEndElement()
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "_XMLSchreibe_DataField")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a Command element after an XML comment naming its type. The element stays open for the
    ''' fields that follow and must be closed by XMLSchreibe_CommandEnd, or by a direct
    ''' WriteEndElement, before the next command starts.
    ''' </summary>
    Public Shared Sub XMLSchreibe_CommandStart(ByRef w As XmlTextWriter, ByVal curType As String, ByVal curCTN As String)
        Try
            With w
                ' The XML comment repeats the command type just before the element.
                .WriteComment(curType)
                .WriteStartElement("Command")
                .WriteAttributeString("Type", curType)
                .WriteAttributeString("CTN", curCTN)
            End With
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_CommandStart")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the innermost open element. It only matches the right command if every DataArray
    ''' opened inside that command has already been closed.
    ''' </summary>
    Public Shared Sub XMLSchreibe_CommandEnd(ByRef w As XmlTextWriter)
        Try
            w.WriteEndElement()
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_CommandEnd")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three components of a vector as fields whose descriptions are sCoordinatesOf plus
    ''' " I", " J" or " K", each with its own DTN. Given "Angle Vector" and DTN 103 to 105, it
    ''' writes "Angle Vector I" with DTN 103, and so on.
    ''' </summary>
    Public Shared Sub XMLSchreibe_VectorIJK(ByRef w As XmlTextWriter, _
        curVector As Vektor3, sCoordinatesOf As String, sCNT_I As String, sCNT_J As String, sCNT_K As String)
        Try
            XMLSchreibe_DataField(m_XMLTextWriter, sCoordinatesOf & " I", curVector.I.ToString, sCNT_I)
            XMLSchreibe_DataField(m_XMLTextWriter, sCoordinatesOf & " J", curVector.J.ToString, sCNT_J)
            XMLSchreibe_DataField(m_XMLTextWriter, sCoordinatesOf & " K", curVector.K.ToString, sCNT_K)
        Catch ex As Exception
            GenericExeptionMessage(ex, "XMLSchreibe_VectorIJK")
        End Try
    End Sub

#End Region

End Class
End Namespace
