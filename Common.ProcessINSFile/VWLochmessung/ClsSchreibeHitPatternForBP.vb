' Two classes build measurement content for a hole feature held in a ClsMP.
' ClsSchreibeHitPatternForMP keeps an MP, and its SchreibeGruppe inserts a group start and a group
' end command after the command whose ID is the feature ID plus "_S". Cls_EG_EH extends ClsMP. Its
' BerechneMesspunkte reads width and length from the CSV feature and stores boundary points and
' hit sets on the shared VWLochmessung object, and SchreibeFeature writes VAP hits and the
' IstEbene1 plane from that object. The calculating and writing methods catch their own
' exceptions, show a message box and return their failure value.
Imports System.Windows
Imports Common.PCDWrapper
Imports PCDLRN

Namespace VWLochmessung
Public Class ClsSchreibeHitPatternForMP

    Private _Cmd As PCDLRN.Command

    Private _MP As ClsMP

    ''' <summary>
    ''' The parameter shadows the field of the same name, so the value is stored by assigning it
    ''' through the MP property.
    ''' </summary>
    Public Sub New(_MP As ClsMP)

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeHitPatternForMP", "Sub New()")

        Try
            Me.MP = _MP
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub


    Public Property Cmd As PCDLRN.Command
        Get
            Return Me._Cmd
        End Get
        Set(ByVal value As PCDLRN.Command)
            Me._Cmd = value
        End Set
    End Property

    Public Property MP As ClsMP
        Get
            Return Me._MP
        End Get
        Set(ByVal value As ClsMP)
            Me._MP = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing if Cmd is Nothing, returns the input Cmd if anything fails, and otherwise
    ''' returns the result of uidStartGroup.FindCommandAndPositionCursorBehindIt; each ByRef UID is
    ''' set as soon as its group command is added.
    ''' </summary>
    Public Function SchreibeGruppe(ByVal Cmd As PCDLRN.Command, ByVal sGroupID As String, ByRef uidStartGroup As ClsUID, ByRef uidEndGroup As ClsUID) As PCDLRN.Command

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeHitPatternForMP", "SchreibeGruppe")

        SchreibeGruppe = Cmd

        Try

            If Cmd Is Nothing Then
                Return Nothing
            End If

            Dim uidCmd As New ClsUID(Cmd)
            Dim Cmds As PCDLRN.Commands = Cmd.Parent

            ' The anchor is looked up in the collection that owns Cmd. If it is missing, the
            ' method raises an exception, shows it, and returns Cmd without adding a group.
            Dim CmdSearch As PCDLRN.Command = Cmds.Item(MP.CSVFeature.ID & "_S")
            If CmdSearch Is Nothing Then
                Throw New Exception(MP.CSVFeature.ID & "_S" & " not found")
            End If
            Cmds.InsertionPointAfter(CmdSearch)

            Dim StartCmd As PCDLRN.Command

            ' The start is added before the end at the insertion point after the anchor, and the
            ' start's ID is set only after both commands exist.
            StartCmd = Cmds.Add(OBTYPE.CMD_LRN_GROUP_START, True)
            uidStartGroup = New ClsUID(StartCmd)

            Dim EndCmd As PCDLRN.Command = Cmds.Add(OBTYPE.CMD_LRN_GROUP_END, True)
            uidEndGroup = New ClsUID(EndCmd)

            StartCmd.ID = sGroupID

            SchreibeGruppe = uidStartGroup.FindCommandAndPositionCursorBehindIt

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

End Class


''' <summary>
''' This class is used for the detection of the following features is 'Slot' is in 'MP.CSVFeature.Name':
''' 'EG' and 'EH'
''' </summary>
''' <remarks></remarks>
Public Class Cls_EG_EH

    Inherits ClsMP

    Public Sub New(_CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
        MyBase.New(_CSVFeature, _VWLochMessung)

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "Cls_EG_EH", "Sub New()")

    End Sub

    Public Overrides Function BerechneMesspunkte() As Boolean

        BerechneMesspunkte = False

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

        Try

            ' W and L keep their earlier values when a field is empty; a non-numeric value makes
            ' CDbl throw, which ends in a message box and a False result.
            If Not (String.IsNullOrEmpty(CSVFeature.Var1)) Then W = CDbl(CSVFeature.Var1)
            If Not (String.IsNullOrEmpty(CSVFeature.Var2)) Then L = CDbl(CSVFeature.Var2)

            ' The smaller side decides the flag. With W 5 and L 12, d is 5, which is not a long
            ' slot; with W 8 and L 20, d is 8, which is above 7.
            Dim d As Double = If(W < L, W, L)

            CSVFeature.IsLangesRechteckloch = False
            If d > 7 Then CSVFeature.IsLangesRechteckloch = True

            ''Surface measurement
            Dim anglesSurfaceBoundaryPoints As Double() = {0, -90, -180, -270}
            VWLochmessung.SurfHitsBP = Me.GetSurfaceBoundaryPointsForSquareSlot(anglesSurfaceBoundaryPoints)

            ''Feature measurement
            VWLochmessung.FeatHitsBP = Me.GetFeatureBoundaryPointsForSquareSlot

            ''VapFeatureMeasurement
            Dim anglesVAPBoundaryPoints As Double() = {90}
            VWLochmessung.VapBP = Me.GetVAPBoundaryPointForRoundSlot(anglesVAPBoundaryPoints)

            ''Lage measuremets
            VWLochmessung.LagebestHitsBP = Me.GetLageBestBoundaryPointsForSquareSlot

            ''Slot detection
            If CSVFeature.IsLangesRechteckloch Then
                ' For other slots, AlignHitsBP keeps whatever it held before.
                VWLochmessung.AlignHitsBP = Me.GetOrientationAlignmentPointsForSquareSlot
            End If

            VWLochmessung.VapHits = GetVAPHits(5)
            VWLochmessung.SurfHits = Me.GetSurfaceHits

            VWLochmessung.FeatHits = Me.GetFeatHits

            VWLochmessung.AlignHits = Me.GetAlignHits
            ' Called only for its effect; nothing is stored from it here.
            GetLageBestHits()

            ' Must stay after the SurfHits assignment above, because it works on that hit set.
            VWLochmessung.SurfHits.VerifyPlaneHitsDirection()

            Dim Cmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

            BerechneMesspunkte = True

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Replaces any earlier Moves with a new ClsFeatureMoves built from the current CSVFeature.
    ''' </summary>
    Public Overrides Function BerechneMoves() As Boolean

        BerechneMoves = False

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")

        Try

            Me.Moves = New ClsFeatureMoves(Me.CSVFeature)

            BerechneMoves = True

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' VapHits and IstEbene1Hits must already be set on VWLochmessung. If writing the vector point
    ''' throws, the plane is not written and the result is False.
    ''' </summary>
    Public Function SchreibeFeature() As Boolean

        SchreibeFeature = False

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeature")

        Try

            ''Vap erstellen
            Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)

            ''IstEbene1 erstellen
            Me.VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")

            SchreibeFeature = True

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    Public Function SchreibeFeatureFlipped() As Boolean

        SchreibeFeatureFlipped = False

        Dim sAct As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeatureFlipped")

        Try

            SchreibeFeatureFlipped = True

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, sAct, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Reads CSVFeature.MathAttibutesMTA directly, so both must be set.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)

    End Function

End Class
End Namespace
