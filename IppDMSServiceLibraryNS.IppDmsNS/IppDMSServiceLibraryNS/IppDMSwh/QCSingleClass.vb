' Builds one characteristic from a plan: the constructor looks up the tolerance in the plan's
' ToleranceDict by uuid, then reads the lower and upper tolerance from whichever tolerance subtype
' the object casts to. The change flags, the ScaleTransform and the reason texts raise
' PropertyChanged so bound views refresh. Each reason text is backed by a Reason list that
' collects messages and is cleared by assigning an empty string. QCSingles depends on this:
' ResetChangeStatus clears the flags and reasons, and GetChangeStatus reads the flags.
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.Windows
Imports System.Windows.Media
Imports IppDMSServiceLibraryNS.QcNS
Imports System.ComponentModel

Namespace Global.IppDMSServiceLibraryNS.IppDMSwh

    Public Class QCSingle
        Inherits IppDmsNS.QC_Single
        Implements INotifyPropertyChanged
        ''' <summary>
        ''' Leaves the tolerance values unset; the reason lists still exist because their fields are
        ''' initialized at construction.
        ''' </summary>
        Sub New()
        End Sub
        ''' <summary>
        ''' Copies one characteristic from the plan. Exceptions, including the two thrown below, are
        ''' shown in a message box and not rethrown. The object still exists, but every field after
        ''' the failing step stays unset; the reason lists always exist.
        ''' </summary>
        Public Sub New(_QC_Single As IppDmsNS.QC_Single, _IPlan As IPlan)
            MyBase.New()
            Try

                ' If Tolerance_ref itself is Nothing, reading uuid throws a
                ' NullReferenceException, which ends in the same message box.
                If _QC_Single.Tolerance_ref.uuid Is Nothing Then
                    Throw New Exception("_QC_Single.Tolerance_ref.uuid Is Nothing")
                End If
                If _IPlan.ToleranceDict Is Nothing Then
                    Throw New Exception("_IPlan.ToleranceDict Is Nothing")
                End If

                ' An unknown uuid is not an error: the tolerance fields stay unset, but SystemID,
                ' name, Detail, Description and IPE_Reference are still copied.
                If _IPlan.ToleranceDict.ContainsKey(_QC_Single.Tolerance_ref.uuid) Then
                    Tolerance = _IPlan.ToleranceDict(_QC_Single.Tolerance_ref.uuid)
                    ToleranceType = Tolerance.GetType

                    ' The listed type names are the expected ones; any other type only breaks into
                    ' an attached debugger and otherwise changes nothing.
                    Select Case ToleranceType.Name
                        Case "Tol_AxisPos_X", "Tol_AxisPos_Y", "Tol_AxisPos_Z", "Tol_AxisDist_A", "Tol_Diameter", "Tol_AxisPos", "Tol_ProfileOfPoint", "Tol_Circularity", "Tol_Distance", "Tol_PlaneAngle_XY", "Tol_PlaneAngle_XZ"
                        Case Else
                            If Debugger.IsAttached Then Debugger.Break()
                    End Select
                    ' The casts are independent checks rather than ElseIf, so if the object
                    ' matches more than one of these types, the later assignment wins.
                    Dim _Tol_AxisPos As Tol_AxisPos = TryCast(Tolerance, Tol_AxisPos)
                    If _Tol_AxisPos IsNot Nothing Then
                        LowerTolerance = _Tol_AxisPos.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_AxisPos.Criterion.UpperToleranceValue
                    End If

                    Dim _Tol_Diameter As Tol_Diameter = TryCast(Tolerance, Tol_Diameter)
                    If _Tol_Diameter IsNot Nothing Then
                        LowerTolerance = _Tol_Diameter.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_Diameter.Criterion.UpperToleranceValue
                    End If

                    Dim _Tol_Form As Tol_Form = TryCast(Tolerance, Tol_Form)
                    If _Tol_Form IsNot Nothing Then
                        ' These values pass through the property setters, so a lower value that
                        ' does not parse as a Double is stored as "0".
                        LowerTolerance = _Tol_Form.Criterion.MinMax
                        UpperTolerance = _Tol_Form.Criterion.ToleranceValue
                    End If


                    Dim _Tol_ProfileOfPoint As Tol_ProfileOfPoint = TryCast(Tolerance, Tol_ProfileOfPoint)
                    If _Tol_ProfileOfPoint IsNot Nothing Then
                        LowerTolerance = _Tol_ProfileOfPoint.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_ProfileOfPoint.Criterion.UpperToleranceValue
                    End If

                    Dim _Tol_Distance As Tol_Distance = TryCast(Tolerance, Tol_Distance)
                    If _Tol_Distance IsNot Nothing Then
                        LowerTolerance = _Tol_Distance.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_Distance.Criterion.UpperToleranceValue
                    End If
                    Dim _Tol_PlaneAngle As Tol_PlaneAngle = TryCast(Tolerance, Tol_PlaneAngle)
                    If _Tol_PlaneAngle IsNot Nothing Then
                        LowerTolerance = _Tol_PlaneAngle.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_PlaneAngle.Criterion.UpperToleranceValue
                    End If
                    Dim _Tol_AxisDistance As Tol_AxisDistance = TryCast(Tolerance, Tol_AxisDistance)
                    If _Tol_AxisDistance IsNot Nothing Then
                        LowerTolerance = _Tol_AxisDistance.Criterion.LowerToleranceValue
                        UpperTolerance = _Tol_AxisDistance.Criterion.UpperToleranceValue
                    End If

                    ' This is reached when no cast matched; LowerTolerance and UpperTolerance then
                    ' stay Nothing.
                    If _Tol_AxisPos Is Nothing AndAlso
                        _Tol_Diameter Is Nothing AndAlso
                        _Tol_Form Is Nothing AndAlso
                        _Tol_ProfileOfPoint Is Nothing AndAlso
                        _Tol_Distance Is Nothing AndAlso
                        _Tol_PlaneAngle Is Nothing AndAlso
                        _Tol_AxisDistance Is Nothing Then
                        If Debugger.IsAttached Then Debugger.Break()
                    End If
                End If

                SystemID = _QC_Single.SystemID
                ' The name of the characteristic is the name of the dimension it is written in
                ' (QCSingles.QCSingleSortedByDimensionDictionary).
                name = _QC_Single.name
                If _QC_Single.GeoObjectDetail IsNot Nothing Then
                    ' Only the first detail entry is used; an empty array throws, and the catch
                    ' then skips Description and IPE_Reference.
                    Detail = _QC_Single.GeoObjectDetail(0).ToString
                End If

                If _QC_Single.Description IsNot Nothing Then
                    Description = _QC_Single.Description
                End If


                ' The IPE reference is Nothing for an empty list and throws for more than one
                ' entry.
                'Singled out IPiece - IPieceKeyVariable
                IPE_Reference = _QC_Single.IPE_ref.SingleOrDefault

            Catch ex As Exception
                MessageBox.Show(ex.Message, "QCSingle - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
        Public Property Tolerance As Tolerance
        Public Property ToleranceType As Type
        Public Property IPE_Reference As ID4Referencing

        ''' <summary>
        ''' Hidden from the debugger's variable windows; the public property below exposes it.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ScaleTransform As ScaleTransform
        Public Property ScaleTransform As ScaleTransform
            Get
                Return _ScaleTransform
            End Get
            Set(value As ScaleTransform)
                _ScaleTransform = value
                Call OnPropertyChanged("ScaleTransform")
            End Set
        End Property
        Protected _LowerTolerance As String
        ''' <summary>
        ''' Keeps only text that Double.TryParse accepts under the current culture. For example,
        ''' "-0.05" is kept, while "abc", "" or Nothing are stored as "0". No PropertyChanged is
        ''' raised for this property.
        ''' </summary>
        Public Property LowerTolerance As String
            Get
                Return _LowerTolerance
            End Get
            Set(value As String)
                Dim myDouble As Double
                If Double.TryParse(value, myDouble) = True Then
                    _LowerTolerance = value
                Else
                    _LowerTolerance = "0"
                End If
            End Set
        End Property
        ''' <summary>
        ''' Unlike LowerTolerance, this auto-property stores any text unchanged and raises no
        ''' notification.
        ''' </summary>
        Public Property UpperTolerance As String

        Private _Detail As String
        Property Detail As String
            Get
                Return _Detail
            End Get
            Set(value As String)
                _Detail = value
            End Set
        End Property
        Protected _IsToleranceAxisMissing As Boolean
        Public Property IsToleranceAxisMissing As Boolean
            Get
                Return _IsToleranceAxisMissing
            End Get
            Set(value As Boolean)
                _IsToleranceAxisMissing = value
                Call OnPropertyChanged("IsToleranceAxisMissing")
            End Set
        End Property
        Protected _IsChangeOnLowerTolerance As Boolean
        Public Property IsChangeOnLowerTolerance As Boolean
            Get
                Return _IsChangeOnLowerTolerance
            End Get
            Set(value As Boolean)
                _IsChangeOnLowerTolerance = value
                Call OnPropertyChanged("IsChangeOnLowerTolerance")
            End Set
        End Property
        Protected _IsChangeOnUpperTolerance As Boolean
        Public Property IsChangeOnUpperTolerance As Boolean
            Get
                Return _IsChangeOnUpperTolerance
            End Get
            Set(value As Boolean)
                _IsChangeOnUpperTolerance = value
                Call OnPropertyChanged("IsChangeOnUpperTolerance")
            End Set
        End Property

        ''' <summary>
        ''' The getter joins all collected reasons with newlines, and the setter appends instead of
        ''' replacing. For example, setting "a" then "b" reads back as "a", newline, "b", and
        ''' setting "" afterward empties the list through Reason.Add.
        ''' </summary>
        Property IsToleranceAxisMissingReason As String
            Get
                Return String.Join(ControlChars.NewLine, _IsToleranceAxisMissingReason)
            End Get
            Set(value As String)
                _IsToleranceAxisMissingReason.Add(value)
                Call OnPropertyChanged("IsToleranceAxisMissingReason")
            End Set
        End Property
        ''' <summary>
        ''' Created with the object, so the reason getters work even when the constructor failed.
        ''' </summary>
        Protected _IsToleranceAxisMissingReason As New Reason
        ''' <summary>
        ''' Uses the same append-or-clear behaviour as IsToleranceAxisMissingReason, backed by its
        ''' own list.
        ''' </summary>
        Property IsChangeOnLowerToleranceReason As String
            Get
                Return String.Join(ControlChars.NewLine, _IsChangeOnLowerToleranceReason)
            End Get
            Set(value As String)
                _IsChangeOnLowerToleranceReason.Add(value)
                Call OnPropertyChanged("IsChangeOnLowerToleranceReason")
            End Set
        End Property
        Protected _IsChangeOnLowerToleranceReason As New Reason

        ''' <summary>
        ''' Uses the same append-or-clear behaviour, backed by _IsChangeOnUpperToleranceReason.
        ''' </summary>
        Property IsChangeOnUpperToleranceReason As String
            Get
                Return String.Join(ControlChars.NewLine, _IsChangeOnUpperToleranceReason)
            End Get
            Set(value As String)
                _IsChangeOnUpperToleranceReason.Add(value)
                Call OnPropertyChanged("IsChangeOnUpperToleranceReason")
            End Set
        End Property
        Protected _IsChangeOnUpperToleranceReason As New Reason
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Bindings match the passed name against the property name, so each string here must match
        ''' its property exactly.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
    ''' <summary>
    ''' A list of messages whose Add clears the whole list when given an empty string or Nothing.
    ''' Overloads only hides the base Add, so a call made through a List(Of String) reference uses
    ''' the base Add and stores the empty value instead of clearing.
    ''' </summary>
    Public Class Reason : Inherits List(Of String)
        Sub New()
        End Sub
        Overloads Sub Add(_sValue As String)
            If String.IsNullOrEmpty(_sValue) Then
                Me.Clear()
            Else
                MyBase.Add(_sValue)
            End If
        End Sub
    End Class
End Namespace
