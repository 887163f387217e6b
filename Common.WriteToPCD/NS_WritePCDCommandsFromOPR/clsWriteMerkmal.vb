' Inserts a depth measurement for a deep-drilled hole into a PCDLRN command list, directly after a
' given command. The constructor stores the feature and a writer object. The writer is used only
' to recall the seat's alignment. MessbareTieflochbohrungNorralor looks up the commands of the
' feature's corresponding seat and its pin by ID and ensures the seat's LKS_ alignment is active.
' It then adds a start-location dimension, Z, L and one further axis line, and an end-location
' command. It returns the end command, with the insertion point left after it.
Imports System.Math
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.PCDWrapper.clsPCDWrapper
Imports Common.WriteToPCD.NS_WritePCDCommands

Namespace NS_WritePCDCommandsFromOPR
    ''' <summary>
    ''' Holds the feature being measured and the writer it shares with other writers; all command
    ''' insertion happens in MessbareTieflochbohrungNorralor.
    ''' </summary>
    Public Class clsWriteMerkmal
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ClsCSVFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _WritePCDCommandsFromCSVFeatureClass As ClsWritePCDCommandsFromCSVFeature
        ''' <summary>
        ''' Overwritten on each call with the alignment active at the insertion point, then compared
        ''' by ID with the seat's LKS_ alignment.
        ''' </summary>
        Private _CurrentAlignment As PCDLRN.AlignCmnd

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal curCSVFeature As ClsCSVFeature, schreibePCDCommandCSVFeatureClass As ClsWritePCDCommandsFromCSVFeature)
            ' Failures show a warning box instead of propagating, so the object is still created.
            Try
                _CSVFeature = curCSVFeature
                _WritePCDCommandsFromCSVFeatureClass = schreibePCDCommandCSVFeatureClass
            Catch ex As Exception
                Dim msg As String = String.Format("{0} - Sub New()", "clsWriteMerkmal")
                MessageBox.Show(ex.Message, msg, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

#Region "Properties"
        Public Property CSVFeature As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property WritePCDCommandsFromCSVFeatureClass As ClsWritePCDCommandsFromCSVFeature
            Get
                Return _WritePCDCommandsFromCSVFeatureClass
            End Get
            Set(value As ClsWritePCDCommandsFromCSVFeature)
                _WritePCDCommandsFromCSVFeatureClass = value
            End Set
        End Property

        Public Property CurrentAlignment As PCDLRN.AlignCmnd
            Get
                Return _CurrentAlignment
            End Get
            Set(value As PCDLRN.AlignCmnd)
                _CurrentAlignment = value
            End Set
        End Property

#End Region

#Region ""

        ''' <summary>
        ''' Mahlist: C:\TFS\PIIP-ME\Dok\Programmierrichtilinien Norralor\Arbeitsfassung\Tieflochbohrung_Beispiele.mm
        ''' Tieflochbohrung = Element auf Tiefe
        ''' </summary>
        ''' <returns>Bemaßung für Tiefe Bohrung</returns>
        ''' <remarks>4-1-2018</remarks>
        Public Function MessbareTieflochbohrungNorralor(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
            ' Result stays Nothing on null input or any caught exception; it is set only at the
            ' end of a successful run.
            MessbareTieflochbohrungNorralor = Nothing
            Try
                If cmd Is Nothing Then
                    MessbareTieflochbohrungNorralor = Nothing
                    Exit Function
                End If

                ' Every lookup and insert below goes through this parent list; cmd is ByRef and
                ' reassigned throughout, so the caller's variable ends up holding the last command
                ' assigned.
                Dim kdos As PCDLRN.Commands = cmd.Parent

                '1. Letztes K-Befehl vor Löschen/Einfügen aufzeichnen
                kdos.InsertionPointAfter(cmd)
                CurrentAlignment = kdos.CurrentAlignment.AlignmentCommand


#Region "1. Ausrichtung"
                ' Chain: feature to corresponding seat to that seat's pin; the line and alignment
                ' commands are found by the pin and seat IDs with the prefixes LINIE_ and LKS_.
                Dim csvFeatureElementsitz As ClsCSVFeature = CSVFeature.NorralorAttributes.CorrespondentElementsitz

                Dim IDElementsitz As String = csvFeatureElementsitz.ID
                Dim IDElementsitzStift As String = csvFeatureElementsitz.NorralorAttributes.CorrespondentElementsitzStift.ID

                Dim cmdElementsitz As PCDLRN.Command = kdos.Item(IDElementsitz)
                Dim cmdElementsitzStift As PCDLRN.Command = kdos.Item(IDElementsitzStift)
                Dim cmdLinieElementsitzStift As PCDLRN.Command = kdos.Item("LINIE_" & IDElementsitzStift)
                Dim cmdLKSElementsitz As PCDLRN.Command = kdos.Item("LKS_" & IDElementsitz)

                ' With no seat command nothing is inserted and cmd is returned unchanged.
                If cmdElementsitz Is Nothing Then
                    'Wenn Element auf der 90° Seite des Tisches liegt
                    'bei PIIP-Wanddicke, Bitte hier die Ecke bestimmen
                    MessbareTieflochbohrungNorralor = cmd
                    Exit Function
                End If

                ' The missing pin, line or alignment cases throw; the catch below reports them and
                ' the function returns Nothing.
                If cmdElementsitzStift Is Nothing Then
                    Throw New Exception("cmdElementstift is Nothing")
                End If

                If cmdLinieElementsitzStift Is Nothing Then
                    Throw New Exception("cmdLinieElementstift is Nothing")
                End If

                If cmdLKSElementsitz Is Nothing Then
                    Throw New Exception("cmdLKSElementstift is Nothing")
                End If

                'Ausrichtung aufrufen
                If Not String.Equals(CurrentAlignment.ID, cmdLKSElementsitz.ID) Then
                    ' Recall only when another alignment is active; the recalled command becomes
                    ' the new anchor for the insertions that follow.
                    cmd = WritePCDCommandsFromCSVFeatureClass.SchreibeAusrichtung.RecallLKSElementSitzNorralor(cmd)
                End If
#End Region

                '2. Einfügestelle nach letztem K-Befehl
                kdos.InsertionPointAfter(cmd)

#Region "2. Bemaßung Tiefe Bohrung"

                cmd = kdos.Add(PCDLRN.OBTYPE.DIMENSION_START_LOCATION, True)

                ' Unique ID kept so the start dimension can be found again after cmd is
                ' reassigned.
                Dim UidBemasstMP As New ClsUID(cmd)
                Dim dimBohrtiefe As PCDLRN.DimensionCmd = cmd.DimensionCommand
                cmd.Marked = True
                Dim outStr As String = ""
                ' Digits are stripped from the generated ID and the feature ID is appended, e.g. a
                ' generated "ABC12" for feature "B7" becomes "ABC_B7".
                For Each c As Char In dimBohrtiefe.ID
                    If Not Char.IsDigit(c) Then
                        outStr = outStr & c
                    End If
                Next
                dimBohrtiefe.ID = outStr & "_" & CSVFeature.ID
                cmd.SetToggleString(3, CType(165, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Ties the dimension to the feature command that has the same ID as the CSV
                ' feature.
                dimBohrtiefe.Feat1 = CSVFeature.ID
#End Region
#Region "3. Punktverbindungslinie"

                kdos.InsertionPointAfter(cmd)
                cmd = kdos.Add(PCDLRN.OBTYPE.DIMENSION_END_LOCATION, True)

                ' Its unique ID is kept for the final return.
                Dim UidVerbindungslinieZeichnen As New ClsUID(cmd)
                ' Going back to the start command makes the following axis lines go between the
                ' start and the end commands.
                cmd = kdos.FindByUniqueID(UidBemasstMP.Hi, UidBemasstMP.Lo)

#End Region

#Region "4. Bemaßung Bohrung Tiefe"

                kdos.InsertionPointAfter(cmd)
                cmd = kdos.Add(PCDLRN.OBTYPE.DIMENSION_Z_LOCATION, True)
                dimBohrtiefe = cmd.DimensionCommand
                ' Nominal depth comes from the feature's dZ, with a tolerance of ±0.1.
                dimBohrtiefe.NOMINAL = CSVFeature.dZ
                dimBohrtiefe.Plus = 0.1
                dimBohrtiefe.Minus = 0.1

#End Region
#Region " 5. Verbinden"

                kdos.InsertionPointAfter(cmd)
                ' Each insert follows the previous one, so the order is Z, L, then the next line.
                cmd = kdos.Add(PCDLRN.OBTYPE.DIMENSION_L_LOCATION, True)
                dimBohrtiefe = cmd.DimensionCommand
                dimBohrtiefe.Plus = 0.1
                dimBohrtiefe.Minus = 0.1

#End Region
#Region "Messpunkt"
                'Messpunkt
                kdos.InsertionPointAfter(cmd)
                ' Added by a raw type code, with a tighter tolerance of ±0.01.
                cmd = kdos.Add(CType(1019, PCDLRN.OBTYPE), True)
                dimBohrtiefe = cmd.DimensionCommand
                dimBohrtiefe.Plus = 0.01
                dimBohrtiefe.Minus = 0.01

#End Region

#Region "Graphik aktualisieren"

                kdos.InsertionPointAfter(cmd)
                ' Redraws the start dimension once all its axis lines exist.
                cmd = kdos.FindByUniqueID(UidBemasstMP.Hi, UidBemasstMP.Lo)
                cmd.ReDraw()

#End Region

                ' The insertion point is set after the end command, so later writers continue
                ' after this block.
                cmd = kdos.FindByUniqueID(UidVerbindungslinieZeichnen.Hi, UidVerbindungslinieZeichnen.Lo)
                kdos.InsertionPointAfter(cmd)

                MessbareTieflochbohrungNorralor = cmd

            Catch ex As Exception
                ' The exception text is shown as a warning and the result stays Nothing.
                Dim msg As String = String.Format("{0} - {1}", "clsWriteMerkmal", "MessbareTieflochbohrungNorralor")
                MessageBox.Show(ex.Message, msg, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

#End Region

    End Class
End Namespace
