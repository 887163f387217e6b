' Collects QCSingle objects and, as each one is added, routes it by the runtime type of its
' tolerance. Seven tolerance types feed a shared tolerance list and a name-keyed dictionary, while
' other types and items without a tolerance are only stored. Three members work on the whole
' collection: ResetChangeStatus clears every item's flags and reason texts, GetChangeStatus
' reports whether any item has a lower or upper tolerance change, and IsPCDLocationDimension
' records whether anything was collected. Failures are shown in a message box and not rethrown.
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.Windows
Imports IppDMSServiceLibraryNS.QcNS

Namespace Global.IppDMSServiceLibraryNS.IppDMSwh

    ''' <summary>
    ''' Collection of QCSingle that, on every insert, collects the tolerances of location, diameter,
    ''' profile, circularity and distance characteristics into one list, and sorts those
    ''' characteristics by name into the dimensions the writer makes of them.
    ''' </summary>
    Public Class QCSingles
        Inherits ObjectModel.Collection(Of QCSingle)
        ''' <summary>
        ''' Becomes True when the first tolerance is collected; nothing in this class sets it back
        ''' to False.
        ''' </summary>
        Public Property IsPCDLocationDimension As Boolean
        ''' <summary>
        ''' Items without a name are grouped under the empty-string key.
        ''' </summary>
        Public Property QCSingleSortedByDimensionDictionary As Dictionary(Of String, List(Of QCSingle))

        Protected _PCDLocationDimensionAxisList As List(Of Tolerance)
        Sub New()
            QCSingleSortedByDimensionDictionary = New Dictionary(Of String, List(Of QCSingle))
        End Sub
        ''' <summary>
        ''' Add and Insert both come through here. The item is stored before sorting, so it stays in
        ''' the collection even if sorting fails. Replacing or removing items does not pass through
        ''' here, so those changes leave the list and dictionary as they were.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As QCSingle)
            Try
                MyBase.InsertItem(index, item)
                Call SortDimensionAxis(item)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "QCSingles - Sub InsertItem()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Returns True from every branch that completes and False only after an exception. Because
        ''' TypeOf also matches subclasses, the first matching branch wins.
        ''' </summary>
        Private Function SortDimensionAxis(_QCSingle As QCSingle) As Boolean
            Dim bRet As Boolean = False
            Try
                If _QCSingle.Tolerance Is Nothing Then
                    bRet = True
                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_AxisPos_X Then
                    Dim Tol_AxisPos_X As IppDmsNS.Tol_AxisPos_X = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_AxisPos_X, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_AxisPos_Y Then
                    Dim Tol_AxisPos_Y As IppDmsNS.Tol_AxisPos_Y = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_AxisPos_Y, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_AxisPos_Z Then
                    Dim Tol_AxisPos_Z As IppDmsNS.Tol_AxisPos_Z = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_AxisPos_Z, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_Diameter Then
                    Dim Tol_Diameter As IppDmsNS.Tol_Diameter = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_Diameter, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_ProfileOfPoint Then
                    Dim Tol_ProfileOfPoint As IppDmsNS.Tol_ProfileOfPoint = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_ProfileOfPoint, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_Circularity Then
                    Dim Tol_Circularity As IppDmsNS.Tol_Circularity = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_Circularity, _QCSingle)
                    bRet = True

                ElseIf TypeOf _QCSingle.Tolerance Is IppDmsNS.Tol_Distance Then
                    Dim Tol_Distance As IppDmsNS.Tol_Distance = _QCSingle.Tolerance
                    Call CollectPCDLocationDimensionAxis(Tol_Distance, _QCSingle)
                    bRet = True

                Else
                    ' Types outside the seven branches are not collected; the name is read but not
                    ' used. A Nothing ToleranceType would throw here and make the result False.
                    Dim sTolType As String = _QCSingle.ToleranceType.Name
                    bRet = True
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "QCSingles - Function SortDimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return (bRet)
        End Function
        ''' <summary>
        ''' All collected items share one list, in insertion order. For example, inserting an X-axis
        ''' and a Y-axis item named "Pos1" and a diameter item named "D1" gives a list of three
        ''' tolerances, with "Pos1" mapped to two items and "D1" to one.
        ''' </summary>
        Private Sub CollectPCDLocationDimensionAxis(_Tolerance As IppDmsNS.Tolerance, _QCSingle As QCSingle)
            Try
                If _PCDLocationDimensionAxisList Is Nothing Then
                    _PCDLocationDimensionAxisList = New List(Of Tolerance)
                    IsPCDLocationDimension = True
                End If
                ' Appends through the property, which returns the same field, so a list assigned
                ' from outside through the setter is appended to.
                PCDDimensionLocationAxisList.Add(_Tolerance)

                ' The characteristics of one name form one dimension, with an axis each; those
                ' without a name form one dimension together.
                Dim sDimensionName As String = If(_QCSingle.name, String.Empty)
                If Not QCSingleSortedByDimensionDictionary.ContainsKey(sDimensionName) Then
                    QCSingleSortedByDimensionDictionary.Add(sDimensionName, New List(Of QCSingle))
                End If
                QCSingleSortedByDimensionDictionary(sDimensionName).Add(_QCSingle)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "QCSingles - Sub CollectPCDLocationDimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        Public Property PCDDimensionLocationAxisList As List(Of Tolerance)
            Get
                Return _PCDLocationDimensionAxisList
            End Get
            Set(value As List(Of Tolerance))
                _PCDLocationDimensionAxisList = value
            End Set
        End Property
        ''' <summary>
        ''' Returns False in every case, because bRet is never set to True. Assigning String.Empty
        ''' to each reason clears its list through Reason.Add, and each setter raises
        ''' PropertyChanged. If an item has a Nothing SystemID, reading uuid throws and the loop
        ''' stops, leaving that item and all later ones unreset.
        ''' </summary>
        Public Function ResetChangeStatus() As Boolean
            Dim bRet As Boolean = False
            Dim sSystemID As String = String.Empty
            Try
                For Each _QCSingle As QCSingle In Me
                    sSystemID = _QCSingle.SystemID.uuid
                    _QCSingle.IsToleranceAxisMissing = False
                    _QCSingle.IsToleranceAxisMissingReason = String.Empty
                    _QCSingle.IsChangeOnLowerTolerance = False
                    _QCSingle.IsChangeOnLowerToleranceReason = String.Empty
                    _QCSingle.IsChangeOnUpperTolerance = False
                    _QCSingle.IsChangeOnUpperToleranceReason = String.Empty
                Next

            Catch ex As Exception
                ' When the failing item's SystemID is Nothing, sSystemID still holds the uuid of
                ' the previous item.
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & "ResetChangeStatus() - " & sSystemID, "QCSingles" & sSystemID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return (bRet)
        End Function
        ''' <summary>
        ''' Returns True at the first item with a lower or upper tolerance change;
        ''' IsToleranceAxisMissing is not considered, and an empty collection gives False.
        ''' </summary>
        Public Function GetChangeStatus() As Boolean
            Dim bRet As Boolean = False
            Dim sSystemID As String = String.Empty
            Try
                For Each _QCSingle As QCSingle In Me
                    sSystemID = _QCSingle.SystemID.uuid
                    If _QCSingle.IsChangeOnLowerTolerance = True Then
                        bRet = True
                        Exit For
                    End If
                    If _QCSingle.IsChangeOnUpperTolerance = True Then
                        bRet = True
                        Exit For
                    End If

                Next

            Catch ex As Exception
                ' bRet is still False when an exception occurs, because the loop exits as soon as
                ' it is set, so a failure reports no change.
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & "GetChangeStatus() - " & sSystemID, "QCSingles" & sSystemID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return (bRet)
        End Function

    End Class
End Namespace
