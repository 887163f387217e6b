' Writes groups of vector points and an edge-point measurement into a PCDLRN command sequence.
' clsVectorPoints is a collection that hands every point the same command and gives it an ID built
' from a shared prefix and the point's position. clsVectorPointsAlign adds four untyped hit slots
' for aligning a hole pattern. clsVWEdgePoint writes a surface hit and then a feature hit, each
' framed by its own optional move.
Imports System.Collections.ObjectModel
Imports Common.Math.WAI

Namespace VWLochmessung
''' <summary>
''' Stellt eine Collection von Vektorpunkten zur Verfügung. Bemerkung: Alle Punkte müssen in derselben Ebene liegen.
''' </summary>
Public Class clsVectorPoints
    Inherits Collection(Of VectorPoint)

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Schreibt alle VektorPunkte in das PPRun
    ''' </summary>
    Public Function SchreibeAlleVectorPunkte(ByRef cmd As PCDLRN.Command, ByVal sVectorPunkeID As String) As PCDLRN.Command
        ' Rval is captured before the loop, so the caller gets back the command as it was passed
        ' in, whatever the loop does to cmd.
        Dim Rval As PCDLRN.Command = cmd
        For Each VP As VectorPoint In Me
            ' IndexOf searches linearly for the first equal item, so prefix "P" with three
            ' distinct points gives "P_0", "P_1" and "P_2". The same instance added twice gets the
            ' first index both times.
            VP.SchreibeVektorpunkt(cmd, sVectorPunkeID & "_" & Me.IndexOf(VP))
        Next

        Return Rval ' Das übergebene PPRun Kommando zurückgeben
    End Function

    ''' <summary>
    ''' Fügt einen Vektorpunkt ein.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As VectorPoint)
        ' Insertion adds no checks of its own, so points on different planes are not rejected.
        MyBase.InsertItem(index, item)


    End Sub

    Property WinkelArray() As Double()
    Get
        Return _WinkelArray
    End Get
    Set
        _WinkelArray = Value
    End Set
    End Property
    Private _WinkelArray() As Double


End Class

''' <summary>
''' Stellt die Punkte dar die nötig sind um ein Lochbild (Mehrere Löcher) auszurichten.
''' </summary>
Public Class clsVectorPointsAlign
    Inherits clsVectorPoints

    ''' <summary>
    ''' Property für einzelnes Loch Messung
    ''' </summary>
    Property Hit1ForLine()
    Get
        Return _Hit1ForLine
    End Get
    Set(ByVal value)
        _Hit1ForLine = value
    End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so the four hit fields are Object and hold any value. This compiles
    ''' only with Option Strict Off.
    ''' </summary>
    Private _Hit1ForLine

    Property Hit2ForLine()
    Get
        Return _Hit2ForLine
    End Get
    Set(ByVal value)
        _Hit2ForLine = value
    End Set
    End Property
    Private _Hit2ForLine

    Property Hit3InMiddleOfSmallSide()
    Get
        Return _Hit3InMiddleOfSmallSide
    End Get
    Set(ByVal value)
        _Hit3InMiddleOfSmallSide = value
    End Set
    End Property
    Private _Hit3InMiddleOfSmallSide

    Property Hit4InMiddleOfSmallSide()
    Get
        Return _Hit4InMiddleOfSmallSide
    End Get
    Set(ByVal value)
        _Hit4InMiddleOfSmallSide = value
    End Set
    End Property
    Private _Hit4InMiddleOfSmallSide

End Class


''' <summary>
''' Stellt Punkt einer FeatureHit dar der als EdgePoint definiert ist
''' </summary>
Public Class clsVWEdgePoint

    Property HitOnFeatureID As String
    Property HitOnFeature As New VectorPoint
    Property HitOnFeature1 As New VectorPoint
    Property HitOnSurfaceID As String
    Property HitOnSurface As New VectorPoint
    Property MoveBetweenSurfaceAndFeatureHit As New Point
    Property MoveToMeasureSurfaceHit As ClsMove
    Property MoveToMeasureVapHit As Point
    Property ProjectedPointsOnPlaneID As String


    ''' <summary>
    ''' Writes, in order: surface move, surface hit, surface move, edge move, feature hit, edge
    ''' move. Each step is skipped when its member is Nothing.
    ''' </summary>
    Function SchreibeEdgePointHitMessung(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
        Dim methodName As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "SchreibeEdgePointHitMessung")
        ' The result is preset to cmd, so the same command is still returned when the Catch block
        ' handles an error.
        SchreibeEdgePointHitMessung = cmd
        Try

            ' A missing command reaches the Catch below, shows a message, and the method returns
            ' Nothing.
            If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")
            ' Sets the insertion point just after cmd on its parent before anything is written.
            cmd.Parent.InsertionPointAfter(cmd)

            ' SURFACE HIT
            If Me.MoveToMeasureSurfaceHit IsNot Nothing Then
                MoveToMeasureSurfaceHit.WriteMove(cmd)
            End If
            'Den Surfacehit schreiben
            If Me.HitOnSurface IsNot Nothing Then
                Me.HitOnSurface.SchreibeVektorpunkt(cmd, Me.HitOnSurfaceID)
            End If
            If Me.MoveToMeasureSurfaceHit IsNot Nothing Then
                ' The same move object is written again after the hit, so it appears on both sides
                ' of it.
                MoveToMeasureSurfaceHit.WriteMove(cmd)
            End If

            ' Edge
            If Me.MoveBetweenSurfaceAndFeatureHit IsNot Nothing Then
                Me.MoveBetweenSurfaceAndFeatureHit.WriteMoveCommand(cmd)
            End If
            'Den Featurehit schreiben
            If Me.HitOnFeature IsNot Nothing Then
                Me.HitOnFeature.SchreibeVektorpunkt(cmd, Me.HitOnFeatureID)
            End If
            If Me.MoveBetweenSurfaceAndFeatureHit IsNot Nothing Then
                Me.MoveBetweenSurfaceAndFeatureHit.WriteMoveCommand(cmd)
            End If

        Catch ex As Exception
            ' Fehlermeldung anzeigen
            System.Windows.MessageBox.Show(ex.Message, methodName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)

        End Try
    End Function

End Class
End Namespace
