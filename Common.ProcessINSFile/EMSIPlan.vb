' Holds a plan as an observable list of IPlanCommand items, with its plan ID, axis tolerance
' strings, features, comments, defaults and unsupported-command list kept in Shared fields. All
' EMSIPlan instances therefore read and write the same plan-level state, and the last constructor
' call sets it.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Common.CommonEnumerations
Imports Common.SerializableCommentClasses
Imports Common.Localization
Imports System.Collections.ObjectModel


<Serializable()> _
Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)
    Implements ICloneable

    Public Const F As String = "F10"
    Private Shared i_TGCount As Integer '301485 Count Turning-Group
    Private Shared i_MSTCount As Integer '301485 Count Milling-Sequence
    ''' <summary>
    ''' Tolerance bounds are stored as formatted text, not numbers.
    ''' </summary>
    Private Shared XAxisLTol As String
    Private Shared XAxisUTol As String
    Private Shared YAxisLTol As String
    Private Shared YAxisUTol As String
    Private Shared ZAxisLTol As String
    Private Shared ZAxisUTol As String
    Private Shared DAxisLTol As String
    Private Shared DAxisUTol As String
    Private Shared LAxisLTol As String
    Private Shared LAxisUTol As String
    Private Shared TAxisLTol As String
    Private Shared TAxisUTol As String
    Private Shared MAxisLTol As String
    Private Shared MAxisUTol As String
    Private Shared _PlanID As String
    Private Shared i_DimensionComments As New List(Of EMSIPlanComment)
    Private Shared i_Features As New EMSIPlanFeatures
    Private Shared _NotSupportedIPCommands As New List(Of String)
    Private Shared i_DefaultParams_TELRILIN As New ProcessINSFile.oAllDefaults_TELRILIN
    Private Shared i_sThickness As String = String.Empty


    ''' <summary>
    ''' Matches, anywhere in a string, eleven characters such as "ML_AB1234_L_": one of MFQBE, L or
    ''' R, three letters or underscores, four digits, one of _ZAB, one of LRVHOU_, then a letter or
    ''' underscore.
    ''' </summary>
    Private Shared sPatternVW As String = "[MFQBE][LR][A-Z_][A-Z_][A-Z_]\d\d\d\d[_ZAB][LRVHOU_][A-Z_]"


    Public Sub New()

        ' Each axis gets a lower bound of -0.5 and an upper of 0.5, formatted with three decimals,
        ' e.g. "-0.500" and "0.500".
        XAxisLTol = CDbl("-0.5").ToString("N3")
        XAxisUTol = CDbl("0.5").ToString("N3")
        YAxisLTol = CDbl("-0.5").ToString("N3")
        YAxisUTol = CDbl("0.5").ToString("N3")
        ZAxisLTol = CDbl("-0.5").ToString("N3")
        ZAxisUTol = CDbl("0.5").ToString("N3")
        DAxisLTol = CDbl("-0.5").ToString("N3")
        DAxisUTol = CDbl("0.5").ToString("N3")
        LAxisLTol = CDbl("-0.5").ToString("N3")
        LAxisUTol = CDbl("0.5").ToString("N3")
        TAxisLTol = CDbl("-0.5").ToString("N3")
        TAxisUTol = CDbl("0.5").ToString("N3")
        MAxisLTol = CDbl("-0.5").ToString("N3")
        MAxisUTol = CDbl("0.5").ToString("N3")
    End Sub

    ''' <summary>
    ''' Only the shared defaults are replaced; the tolerance strings keep whatever values they
    ''' already had.
    ''' </summary>
    Public Sub New(DefaultParams_TELRILIN As ProcessINSFile.oAllDefaults_TELRILIN)
        i_DefaultParams_TELRILIN = DefaultParams_TELRILIN
    End Sub

    ''' <summary>
    ''' This initializer runs the parameterless constructor when the type is first used, after the
    ''' Shared fields above are initialized.
    ''' </summary>
    Private Shared _IPlan As New EMSIPlan

    Public Property PlanID As String
        Get
            Return _PlanID
        End Get
        Set(value As String)
            _PlanID = value
        End Set
    End Property

    Public ReadOnly Property Features As String
        Get
            ' The integer count is implicitly converted to String because Option Strict is Off.
            Return i_Features.Count
        End Get
    End Property

    ''' <summary>
    ''' Unlike the plan state above, this list belongs to each instance.
    ''' </summary>
    Public Property IPCommands As New ArrayList

    Public Shared ReadOnly Property NotSupportedIPCommands As List(Of String)
        Get
            Return _NotSupportedIPCommands
        End Get
    End Property


End Class
