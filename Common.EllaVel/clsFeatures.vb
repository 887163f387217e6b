' Measures how widely the deltas of a list of features spread. RangeX, RangeY and RangeZ each
' subtract a private per-axis minimum from the matching maximum, and every helper rebuilds its
' list from the current items on each call, so nothing is cached between reads. RangeV instead
' sorts delta lengths by direction against each feature's nominal vector and adds the largest
' magnitude from each side. Exceptions are caught, shown in a WPF message box and turned into a
' zero result.
Option Explicit On
Option Strict On
Option Infer Off


Imports System
Imports System.Collections.ObjectModel
Imports System.Windows
Imports Common.BasisKlassen.BaseClasses
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures


Public Class clsFeatures : Inherits Collection(Of ClsFeature)

    Public ReadOnly Property RangeX() As Double
        Get
            ' Subtracts the minimum from the maximum. Min -0.2 and
            ' max 0.3 give 0.5, and min 0.1 and max 0.3 give 0.2.
            Return MaxX() - MinX()
        End Get
    End Property
    Public ReadOnly Property RangeY() As Double
        Get
            Return MaxY() - MinY()
        End Get
    End Property
    Public ReadOnly Property RangeZ() As Double
        Get
            Return MaxZ() - MinZ()
        End Get
    End Property
    ''' <summary>
    ''' Adds the longest opposing length to the longest same-direction length, so the result is
    ''' never negative, and an empty collection gives 0 without any message.
    ''' </summary>
    Public ReadOnly Property RangeV() As Double
        Get
            Dim _Range As Double = 0.0R
            Try
                'alle Deltafeatures nach gegenläufig und gleichläufig sortieren
                Dim _Gegenläufige As New Generic.List(Of Double)
                Dim _Gleichläufige As New Generic.List(Of Double)
                For Each Feature As ClsFeature In Me.Items
                    ' Only the length and the direction of the vector returned here for the delta
                    ' and the nominal vector are used below.
                    Dim _Delta As Common.Math.WAI.Vektor3 = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(Feature.Delta.ToVector, Feature.NominalVector)
                    ' With a tolerance of 0.0, this test picks the list for the length, and
                    ' opposing lengths are stored negated.
                    If _Delta.IstGegenläufig(Feature.NominalVector, 0.0R) Then
                        _Gegenläufige.Add(-_Delta.Lenght)
                    Else
                        _Gleichläufige.Add(_Delta.Lenght)
                    End If
                Next
                'gibts gegenläufige deltas?
                Dim _Max As Double = 0.0R
                If _Gegenläufige.Count > 0 Then
                    ' _Max receives the smallest, most negative entry, which is the longest
                    ' opposing delta, and it stays 0 when nothing opposes. Example: opposing
                    ' lengths 0.2 and 0.4 give -0.4, same-direction lengths 0.1 and 0.3 give 0.3
                    ' in _Min, and the range is 0.4 + 0.3 = 0.7.
                    _Max = _Gegenläufige.ToArray().Min()
                End If
                Dim _Min As Double = 0.0R
                If _Gleichläufige.Count > 0 Then
                    ' With no same-direction features only the opposing side counts.
                    _Min = _Gleichläufige.ToArray().Max
                End If
                'ermittle Range
                _Range = System.Math.Abs(_Max) + System.Math.Abs(_Min)
            Catch ex As Exception
                ' Because _Range is set only after both lists are evaluated, any exception leaves
                ' it at 0.
                MessageBox.Show(ex.Message, "clsFeatures - RangeV",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return _Range
        End Get
    End Property
    ''' <summary>
    ''' Collects the X component of every feature's delta and takes the smallest with
    ''' Enumerable.Min.
    ''' </summary>
    Private Function MinX() As Double
        Dim _Min As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.X)
            Next
            ' On an empty collection Min throws InvalidOperationException, so the catch shows a
            ' message and 0 is returned, and RangeX then shows two messages and yields 0.
            _Min = _List.ToArray.Min
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MinX()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Min
    End Function
    ''' <summary>
    ''' Mirrors MinX but keeps the largest X, with the same message-and-zero outcome when empty.
    ''' </summary>
    Private Function MaxX() As Double
        Dim _Max As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.X)
            Next
            _Max = _List.ToArray.Max
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MaxX()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Max
    End Function
    Private Function MinY() As Double
        Dim _Min As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.Y)
            Next
            _Min = _List.ToArray.Min
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MinY()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Min
    End Function
    Private Function MaxY() As Double
        Dim _Max As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.Y)
            Next
            _Max = _List.ToArray.Max
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MaxY()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Max
    End Function
    Private Function MinZ() As Double
        Dim _Min As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.Z)
            Next
            _Min = _List.ToArray.Min
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MinZ()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Min
    End Function
    Private Function MaxZ() As Double
        Dim _Max As Double = 0.0R
        Try
            Dim _List As New Generic.List(Of Double)
            For Each Feature As ClsFeature In Me.Items
                _List.Add(Feature.Delta.Z)
            Next
            _Max = _List.ToArray.Max
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeatures - MaxZ()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _Max
    End Function
End Class
