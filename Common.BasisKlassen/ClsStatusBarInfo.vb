Option Explicit On
Option Strict Off

Imports System.ComponentModel
Imports Common.CommonEnumerations

''' <summary>
''' Progress and status of a long operation, passed as UserState of BackgroundWorker.ReportProgress
''' to the status bar: the texts to show, the progress bar values and the object just worked on.
''' </summary>
''' <remarks>
''' Visibility and Cursor hold WPF values (System.Windows.Visibility, System.Windows.Input.Cursor).
''' Their backing fields are Object so that the class also loads where WPF is absent (worker code
''' under test), as long as these two properties are not touched.
''' </remarks>
Public Class ClsStatusBarInfo

    ''' <summary>Which progress bar an info is meant for.</summary>
    Public Enum ENUM_PROGRESSBAR
        ''' <summary>The main progress bar (default).</summary>
        ProgressbarOne = 0
        ProgressbarTwo
        INNERPROGRESSBAR
        STATUSBARINFOTWO
        WRITEFEATURESTOMEMORYSTREAM
    End Enum

    ''' <summary>How Value relates to PGBMaximum.</summary>
    Public Enum ENUM_MODE_PROGRESSBAR
        ''' <summary>Value counts from 0 to PGBMaximum.</summary>
        ABSOLUTE = 0
        ''' <summary>Value is a percentage (0 to 100).</summary>
        PERCENTAGE
    End Enum

    ''' <summary>A second, simple progress bar description (maximum, value, text, visibility).</summary>
    Public Class ProgressbarInfo
        Public Property Maximum As Integer
        Public Property Value As Integer
        Public Property Text As String = String.Empty

        Private _Visibility As Object
        ''' <summary>A System.Windows.Visibility; Visible until set.</summary>
        Public Property Visibility As System.Windows.Visibility
            Get
                Return CType(_Visibility, System.Windows.Visibility)
            End Get
            Set(value As System.Windows.Visibility)
                _Visibility = value
            End Set
        End Property
    End Class

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Maximum of the progress bar, whether all values are defined, and whether the progress
    ''' is indeterminate (a count not known yet).
    ''' </summary>
    Public Sub New(ByVal _PGBMaximum As Integer, ByVal _HasAllDefined As Boolean, ByVal _IsIndeterminate As Boolean)
        Me.PGBMaximum = _PGBMaximum
        Me.HasAllDefined = _HasAllDefined
        Me.IsIndeterminate = _IsIndeterminate
    End Sub

    ''' <summary>The operation the progress belongs to.</summary>
    Public Property Operation As ENUM_OPERATION

    ''' <summary>The main status text.</summary>
    Public Property Message As String = String.Empty

    ''' <summary>A fixed text part that Message is built from (e.g. "Writing ... for").</summary>
    Public Property MessageFix As String = String.Empty

    ''' <summary>A short text shown at the progress bar (e.g. "3 of 7").</summary>
    Public Property Text As String = String.Empty

    ''' <summary>The progress text (e.g. "12 of 300").</summary>
    Public Property ProgressMessage As String = String.Empty

    ''' <summary>Current value of the progress bar (see ValueMode).</summary>
    Public Property Value As Integer

    ''' <summary>Maximum of the progress bar.</summary>
    Public Property PGBMaximum As Integer

    Public Property ValueMode As ENUM_MODE_PROGRESSBAR = ENUM_MODE_PROGRESSBAR.ABSOLUTE

    Public Property IsIndeterminate As Boolean

    ''' <summary>True when the info carries all values the status bar needs.</summary>
    Public Property HasAllDefined As Boolean

    ''' <summary>The feature, operation or command being worked on.</summary>
    Public Property AnyKindOfObject As Object

    ''' <summary>ID of the feature or operation being worked on.</summary>
    Public Property ID_FeatOrPR As String = String.Empty

    Public Property ForProgressbar As ENUM_PROGRESSBAR = ENUM_PROGRESSBAR.ProgressbarOne

    Public Property ProgressbarOne As New ProgressbarInfo

    ''' <summary>The worker that reports this info.</summary>
    Public Property AsyncWorker As BackgroundWorker

    Private _Visibility As Object
    ''' <summary>A System.Windows.Visibility of the progress bar; Visible until set.</summary>
    Public Property Visibility As System.Windows.Visibility
        Get
            Return CType(_Visibility, System.Windows.Visibility)
        End Get
        Set(value As System.Windows.Visibility)
            _Visibility = value
        End Set
    End Property

    Private _Cursor As Object
    ''' <summary>A System.Windows.Input.Cursor to show while working; Nothing keeps the cursor.</summary>
    Public Property Cursor As System.Windows.Input.Cursor
        Get
            Return CType(_Cursor, System.Windows.Input.Cursor)
        End Get
        Set(value As System.Windows.Input.Cursor)
            _Cursor = value
        End Set
    End Property

    Private _LastReportedValue As Integer = -1

    ''' <summary>
    ''' Sets Value to Current and PGBMaximum to Total (absolute mode) and reports this info with
    ''' Current as progress value, but only once per 1 % of Total (always for the first and the
    ''' last step), so that long loops do not flood the UI thread.
    ''' </summary>
    Public Sub ReportProgressAbsoluteInUpdateInterval(ByVal Worker As BackgroundWorker, ByVal Current As Integer, ByVal Total As Integer)
        Me.ValueMode = ENUM_MODE_PROGRESSBAR.ABSOLUTE
        Me.Value = Current
        Me.PGBMaximum = Total
        If Worker Is Nothing Then Exit Sub
        Dim Interval As Integer = System.Math.Max(1, Total \ 100)
        If Current <= 1 OrElse Current >= Total OrElse Current Mod Interval = 0 Then
            Worker.ReportProgress(Current, Me)
            _LastReportedValue = Current
        End If
    End Sub

    ''' <summary>
    ''' Sets Value to the percentage of Current in Total (percentage mode) and reports this info
    ''' with it; with OnlyWhenChanged only when the percentage differs from the last one reported.
    ''' </summary>
    Public Sub ReportProgressInPercentage(ByVal Worker As BackgroundWorker, ByVal Current As Integer, ByVal Total As Integer, ByVal OnlyWhenChanged As Boolean)
        Dim Percent As Integer = 0
        If Total > 0 Then
            Percent = CInt(System.Math.Floor(System.Math.Min(System.Math.Max(Current, 0), Total) * 100.0R / Total))
        End If
        Me.ValueMode = ENUM_MODE_PROGRESSBAR.PERCENTAGE
        Me.Value = Percent
        If Worker Is Nothing Then Exit Sub
        If OnlyWhenChanged AndAlso Percent = _LastReportedValue Then Exit Sub
        Worker.ReportProgress(Percent, Me)
        _LastReportedValue = Percent
    End Sub

End Class
