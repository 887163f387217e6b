' Types that the files of this part name in Common.ProcessINSFile.ProcessINSFile and no file declared;
' written from their callers (members as used, nothing more).
Imports System.Collections.ObjectModel
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile

    ''' <summary>A tolerance pair of one VW dimension axis (ClsVWFeature.DimAxis_*).</summary>
    <Serializable>
    Public Class oTol
        Public Property UpTol As Double
        Public Property LoTol As Double
    End Class

    ''' <summary>A plain position; base of oPoint.</summary>
    <Serializable>
    Public Class oXYZ
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.000},{1:0.000},{2:0.000}", X, Y, Z)
        End Function
    End Class

    ''' <summary>A runout point of a VW contour point (R1/R2) with its vectors.</summary>
    <Serializable>
    Public Class oRunoutPoint
        Public Property Name As String
        Public Property Point As Common.Math.WAI.Point
        Public Property EdgeVector As Common.Math.WAI.Vektor3
        Public Property PlaneVector As Common.Math.WAI.Vektor3
        Public Property SurfaceVector As Common.Math.WAI.Vektor3
        Public Property IsValid As Boolean
        Public Property IsReadFromAutomationReturnsZero As Boolean
        Public Property IsRunoutpointFromAutomationIncorrect As Boolean
    End Class

    ''' <summary>A command the change manager keeps for one VW feature.</summary>
    Public Interface IChangeManagerCommand
        Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        Function ReadNominals() As Boolean
        Function RestoreNominals() As Boolean
    End Interface

    ''' <summary>The measured command groups of a DMIS feature (PCALL/measured feature ... RMEAS).</summary>
    Public Class oMeasuredFeatures
        Inherits List(Of PCDCommandClass)

        ''' <summary>The first command of any group whose ID is the given one, else Nothing.</summary>
        Public Function FindHitCommandByID(ByVal ID As String) As PCDLRN.Command
            For Each grp As PCDCommandClass In Me
                For Each cmd As PCDLRN.Command In grp
                    If cmd.ID = ID Then Return cmd
                Next
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The toolkit (VW) features of a part program.</summary>
    Public Class oToolkitFeatures
        Inherits List(Of ClsVWFeature)
    End Class

    ''' <summary>The INS input lines of a PMP feature.</summary>
    Public Class PMPINSInputLines
        Inherits List(Of String)
    End Class

    ''' <summary>A list of PMP features (008 writes them after the alignment).</summary>
    Public Class PMPFeatures
        Inherits List(Of PMPFeature)
    End Class

    ''' <summary>A VW measuring-point name taken from a feature's VWMP text.</summary>
    Public Class CSV_VWMP
        Public Property MP As String

        Public Shared Widening Operator CType(ByVal MP As String) As CSV_VWMP
            Return New CSV_VWMP With {.MP = MP}
        End Operator

        Public Overrides Function ToString() As String
            Return MP
        End Function
    End Class

    ''' <summary>Label and comment lines a feature carries into the part program.</summary>
    <Serializable>
    Public Class ClsFeatureAttributes
        Public Property FeatureLabel As String
        Public Property FeatureCommentsList As New List(Of String)
    End Class

    ''' <summary>
    ''' The attributes of a feature read from an IXVIVAN IPP CSV row: its label (label indicator and
    ''' feature name) and, as comment lines, the CSV lines it was read from behind the comment indicator.
    ''' </summary>
    <Serializable>
    Public Class ClsIXVIVANAttributes
        Public Property FeatureAttributes As ClsFeatureAttributes

        Public Sub New(ByVal CSVFeature As ClsCSVFeature)
            FeatureAttributes = New ClsFeatureAttributes With {
                .FeatureLabel = Common.ProcessThePPCommands.SharedPattern.SharedStrings.IXVIVANIppFeatureLabelIndicator & CSVFeature.CSVFeatureName}
            If CSVFeature.CSVInputLines IsNot Nothing Then
                For Each sLine As String In CSVFeature.CSVInputLines
                    FeatureAttributes.FeatureCommentsList.Add(Common.ProcessThePPCommands.SharedPattern.SharedStrings.IXVIVANIppFeatureCommentIndicator & " " & sLine)
                Next
            End If
        End Sub
    End Class

    ''' <summary>Finds commands of the part program for a feature.</summary>
    Public Class ClsGiveMe
        ''' <summary>
        ''' The vector point (PO point) command of the feature ID, named as GiveMe.PO_PointIDBasedOnCompanyName
        ''' names it for the company, or Nothing when the part program has none.
        ''' </summary>
        Public Shared Function VectorPointCommandFromPP(ByVal Cmds As PCDLRN.Commands, ByVal ID As String, ByVal Firma As ENUM_COMPANIES) As ClsCommandWrapper
            Dim sPOID As String = GiveMe.PO_PointIDBasedOnCompanyName(Firma, ID)
            If String.IsNullOrEmpty(sPOID) OrElse Cmds Is Nothing Then Return Nothing
            For Each cmd As PCDLRN.Command In Cmds
                If String.Equals(cmd.ID, sPOID, StringComparison.OrdinalIgnoreCase) Then Return New ClsCommandWrapper(cmd, Nothing)
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The language codes oCSVSettings.SelectedLanguage holds (as Localize reduces them).</summary>
    Public Class IniFile
        Public NotInheritable Class ENUM_LANGUAGE_ABBREVIATION
            Public Const DE As String = "de"
        End Class
    End Class

    ''' <summary>Item indexes of toggle fields read with Command.GetToggleValue.</summary>
    Public Enum ENUM_FIELD_ITEMS
        ENUM_USE_OPTIONS = 1
    End Enum

#Region "Standard parts"
    ''' <summary>A standard part (Normteil) with the dimensions of its kind.</summary>
    <Serializable>
    Public Class Normteil
        Implements ICloneable

        Public Sub New()
        End Sub

        Public Sub New(ByVal ID As String)
            Me.ID = ID
        End Sub

        Public Property ID As String
        Public Property Title As String
        Public Property Typ As NORMTEILTYP = NORMTEILTYP.UNBEKANNT
        Public Property FuerCSVFeature As String
        Public Property MissingParameter As New List(Of String)
        Public Property Kugel As NormteilKugel
        Public Property Kegel As NormteilKegel
        Public Property Zylinder As NormteilZylinder
        Public Property Gewindestift As NormteilGewindestift
        Public Property Hutmutter As NormteilHutmutter
        Public Property Gewinde As Gewinde

        Public Function Clone() As Object Implements ICloneable.Clone
            Return ADObjectCloner.DeepCopy(Me)
        End Function
    End Class

    <Serializable>
    Public Class NormteilKugel
        Public Property D As Double
        Public Property DA As Double
        Public Property T As Double
    End Class

    <Serializable>
    Public Class NormteilKegel
        Public Property D As Double
        Public Property D1 As Double
        Public Property D2 As Double
        Public Property DA As Double
        Public Property H As Double
        Public Property R As Double
        Public Property T As Double
        Public Property IsMeasureBasePlane As Boolean
    End Class

    <Serializable>
    Public Class NormteilZylinder
        Public Property D As Double
        Public Property H As Double
        Public Property IsMeasureBasePlane As Boolean
    End Class

    <Serializable>
    Public Class NormteilGewindestift
        Public Property D As Double
        Public Property DA As Double
        Public Property H As Double
        Public Property T As Double
        Public Property Pitch As Double
    End Class

    <Serializable>
    Public Class NormteilHutmutter
        Public Property D As Double
        Public Property DA As Double
        Public Property H As Double
        Public Property IsMeasureBasePlane As Boolean
        ' Head diameters and the heights of the two parts (008's cap-nut writers read them).
        Public Property D1 As Double
        Public Property D2 As Double
        Public Property H1 As Double
        Public Property H2 As Double
    End Class

    ''' <summary>A thread: core diameter D and outer diameter DA.</summary>
    <Serializable>
    Public Class Gewinde
        Public Property D As Double
        Public Property DA As Double
    End Class

    ''' <summary>The standard parts a plan needs or has.</summary>
    <Serializable>
    Public Class Normteile
        Inherits List(Of Normteil)
    End Class

    ''' <summary>A standard part a feature needs: its ID and the feature that needs it.</summary>
    <Serializable>
    Public Class NormteilBenoetigt
        Inherits Normteil
    End Class
#End Region

#Region "TELRILIN default parameters"
    ''' <summary>The TELRILIN default parameters written into MST lines, one group per strategy.</summary>
    <Serializable>
    Public Class oAllDefaults_TELRILIN
        Public Property Thickness As Double = 0.0
        Public Property IsT1WrittenToTheCSVFile As Boolean = False
        Public Property AA As New AA
        Public Property BK As New BK
        Public Property DG As New DG
        Public Property GA As New DG
    End Class

    ''' <summary>TELRILIN_AA: the probing offset of a point.</summary>
    <Serializable>
    Public Class AA
        Public Property TELRILIN_OFFSET_PROBING_PT_AA As String = "0.000"
    End Class

    ''' <summary>The hole strategies (DG, GA ...): probing offset and distance of the plane points.</summary>
    <Serializable>
    Public Class DG
        Public Property TELRILIN_OFFSET_PROBING_PT As String = "2.000"
        Public Property TELRILIN_DIST_PLANE_PT As String = "1.000"
    End Class

    ''' <summary>The parameters of a CB hole, taken from its MST parameter pairs.</summary>
    Public Class CB
        Inherits DG
        Public Sub New(ByVal VWCB As VW_CB)
            If VWCB.CSVFeature Is Nothing OrElse VWCB.CSVFeature.MST Is Nothing Then Return
            For Each p As oParamPair In VWCB.CSVFeature.MST.ParamPairs
                Select Case p.ParamName
                    Case "TELRILIN_OFFSET_PROBING_PT" : TELRILIN_OFFSET_PROBING_PT = p.ParamValue
                    Case "TELRILIN_DIST_PLANE_PT" : TELRILIN_DIST_PLANE_PT = p.ParamValue
                End Select
            Next
        End Sub
    End Class

    ''' <summary>The parameters of a standard part (LC ...) strategy: the plane point distance.</summary>
    Public Class LC
        Public Property TELRILIN_DIST_PLANE_PT As String = "3.000"
        Public Sub New(ByVal VWStandardPart As ClsVWStandardPart)
            If VWStandardPart.CSVFeature Is Nothing OrElse VWStandardPart.CSVFeature.MST Is Nothing Then Return
            Dim p As oParamPair = VWStandardPart.CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_DIST_PLANE_PT")
            If p IsNot Nothing Then TELRILIN_DIST_PLANE_PT = p.ParamValue
        End Sub
    End Class

    ''' <summary>
    ''' The distances of the form and pre-probing points of a contour point (TELRILIN_BA/BM/BD), as
    ''' written into the MST line: width 6, three decimals (as Convert_ToCSV_OPR writes them).
    ''' </summary>
    Public Class BA
        Public Property TELRILIN_DIST_FORM_PT1 As String
        Public Property TELRILIN_DIST_PRE_PROBING_PT1 As String
        Public Property TELRILIN_DIST_FORM_PT2 As String
        Public Property TELRILIN_DIST_PRE_PROBING_PT2 As String
        Public Sub New(ByVal VWCP As VWContourPoint)
            TELRILIN_DIST_FORM_PT1 = String.Format("{0,6:0.000}", VWCP.DP1.Distance)
            TELRILIN_DIST_PRE_PROBING_PT1 = String.Format("{0,6:0.000}", VWCP.PPP1.Distance)
            TELRILIN_DIST_FORM_PT2 = String.Format("{0,6:0.000}", VWCP.DP2.Distance)
            TELRILIN_DIST_PRE_PROBING_PT2 = String.Format("{0,6:0.000}", VWCP.PPP2.Distance)
        End Sub
    End Class

    ''' <summary>TELRILIN_BF: one form point and one pre-probing point.</summary>
    Public Class BF
        Public Property TELRILIN_DIST_FORM_PT1 As String
        Public Property TELRILIN_DIST_PRE_PROBING_PT1 As String
        Public Sub New(ByVal VWCP As VWContourPoint)
            TELRILIN_DIST_FORM_PT1 = String.Format("{0,6:0.000}", VWCP.DP1.Distance)
            TELRILIN_DIST_PRE_PROBING_PT1 = String.Format("{0,6:0.000}", VWCP.PPP1.Distance)
        End Sub
    End Class

    ''' <summary>TELRILIN_BH/BP: one form point and one pre-probing point.</summary>
    Public Class BH
        Inherits BF
        Public Sub New(ByVal VWCP As VWContourPoint)
            MyBase.New(VWCP)
        End Sub
    End Class

    ''' <summary>TELRILIN_BK: form point, pre-probing point and probing offset (the cut point).</summary>
    <Serializable>
    Public Class BK
        Public Property TELRILIN_DIST_FORM_PT_BK As String = "2.000"
        Public Property TELRILIN_DIST_PRE_PROBING_PT_BK As String = "3.000"
        Public Property TELRILIN_OFFSET_PROBING_PT As String = "2.000"
        Public Sub New()
        End Sub
        Public Sub New(ByVal VWCP As VWContourPoint)
            TELRILIN_DIST_FORM_PT_BK = String.Format("{0,6:0.000}", VWCP.DP1.Distance)
            TELRILIN_DIST_PRE_PROBING_PT_BK = String.Format("{0,6:0.000}", VWCP.PPP1.Distance)
            TELRILIN_OFFSET_PROBING_PT = String.Format("{0,6:0.000}", VWCP.DP2.Distance)
        End Sub
    End Class
#End Region

End Namespace

''' <summary>A constructed plan feature; it carries the members of IPlanBasicFeature.</summary>
Public Interface IPlanConstFeature
    Inherits IPlanBasicFeature
End Interface

