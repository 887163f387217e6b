' Keeps the feature collections of a part program. oPPInfo owns one oVWFeatures and one
' oToolkitFeatures, both created empty in its constructor and replaceable through properties.
' oVWFeatures is an observable collection of IVWFeature with two lookups: one by the feature's own
' ID, and one by the ID of a point held inside a VWContourPoint. The second lookup finds the
' contour point that owns that point. Both return Nothing for a null or empty ID, or when nothing
' matches.
Imports System.Windows

Imports PCDLRN

Imports System
Imports System.Collections.ObjectModel

Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile
Public Class oVWFeatures
    Inherits ObservableCollection(Of IVWFeature)

    ''' <summary>
    ''' Ordinal, case-sensitive comparison; the first feature in collection order with that ID wins.
    ''' </summary>
    Public Function FindByID(sID As String) As IVWFeature
        Dim r As IVWFeature = Nothing
        Try
            If String.IsNullOrEmpty(sID) = False Then
                For Each feature As IVWFeature In Me
                    If String.Equals(feature.ID, sID) = True Then
                        r = feature
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "oVWFeatures - FindByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Only VWContourPoint items can match. Their PPP1, PPP2 and DP1 to DP5 sub-features are
    ''' checked in that order, skipping any that are Nothing, and the first contour point with a
    ''' sub-feature ID equal to sID is returned. Example: if sID equals the DP3 ID of the second
    ''' contour point, that contour point is returned and later items are not checked.
    ''' </summary>
    Public Function FindParentFeatureByID(sID As String) As IVWFeature
        Dim r As IVWFeature = Nothing
        Try
            If String.IsNullOrEmpty(sID) = False Then
                For Each feature As IVWFeature In Me
                    Dim t As Type = feature.GetType
                    ' Any item whose type name is neither VW_Point nor VWContourPoint shows a
                    ' message box and the scan goes on. A collection with several such items
                    ' therefore raises one box per item on every call.
                    Select Case t.Name
                        Case "VW_Point", "VWContourPoint"
                        Case Else
                            MessageBox.Show("Not yet supported type : " & t.Name, "oVWFeatures - FindParentFeatureByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End Select
                    Dim cfp As VWContourPoint = TryCast(feature, VWContourPoint)
                    If cfp IsNot Nothing Then
                        If cfp.PPP1 IsNot Nothing Then
                            If String.Equals(cfp.PPP1.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.PPP2 IsNot Nothing Then
                            If String.Equals(cfp.PPP2.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.DP1 IsNot Nothing Then
                            If String.Equals(cfp.DP1.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.DP2 IsNot Nothing Then
                            If String.Equals(cfp.DP2.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.DP3 IsNot Nothing Then
                            If String.Equals(cfp.DP3.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.DP4 IsNot Nothing Then
                            If String.Equals(cfp.DP4.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                        If cfp.DP5 IsNot Nothing Then
                            If String.Equals(cfp.DP5.ID, sID) = True Then
                                r = feature
                                Return r
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' sID is appended to the message so the failing lookup can be identified.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & sID, "oVWFeatures - FindParentFeatureByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function
End Class

Public Class oPPInfo
    ''' <summary>
    ''' Both are created in the constructor, so they are non-null until a setter assigns Nothing.
    ''' </summary>
    Protected _IVWFeatures As oVWFeatures
    Protected _ToolKitFeatures As oToolkitFeatures

    Sub New()
        _IVWFeatures = New oVWFeatures
        _ToolKitFeatures = New oToolkitFeatures
    End Sub

    Public Property IVWFeatures As oVWFeatures
        Get
            Return _IVWFeatures
        End Get
        Set(ByVal value As oVWFeatures)
            _IVWFeatures = value
        End Set
    End Property
    Public Property ToolKitFeatures As oToolkitFeatures
        Get
            Return _ToolKitFeatures
        End Get
        Set(ByVal value As oToolkitFeatures)
            _ToolKitFeatures = value
        End Set
    End Property
End Class
End Namespace
