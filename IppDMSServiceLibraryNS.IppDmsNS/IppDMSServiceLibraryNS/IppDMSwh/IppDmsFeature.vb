' Wraps one existing IPE element and records which of its more specific types it also is, so later
' code can test a Boolean flag or read a typed reference instead of casting again. The constructor
' copies the wrapped element's base properties onto this object, keeps the original reference, and
' then tries a cast to each known subtype, storing the result and setting the matching flag when
' the cast succeeds. The query functions then read nominal vectors, origin coordinates, diameters
' and touch directions from whichever typed reference is set, checking them in a fixed priority
' order. Failures are shown in WPF message boxes and are not rethrown, so callers receive Nothing
' or 0.0 instead of an exception.
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows
Imports Common.PCDWrapper
Imports ipedms = IppDMSServiceLibraryNS.IppDmsNS

Namespace Global.IppDMSServiceLibraryNS.IppDMSwh
    ''' <summary>
    ''' The class is itself an IPE and also holds another IPE. The copied base properties and the
    ''' wrapped reference start out equal, but later changes to either are not reflected in the
    ''' other.
    ''' </summary>
    Public Class IppDmsFeature
        Inherits IPE
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Used only to build the caption of the constructor's message boxes.
        ''' </summary>
        Private Const ConstClassName As String = "IppDmsFeature"
        ''' <summary>
        ''' Holds the wrapped element's runtime type, such as IPE_RoundHole, and not the declared
        ''' type IPE.
        ''' </summary>
        Private _Type As Type
        ''' <summary>
        ''' Each typed field below holds either the same object as this one, seen through a subtype,
        ''' or Nothing when that cast failed. Every flag field is True only when its matching cast
        ''' succeeded in the constructor.
        ''' </summary>
        Private _IPE As IPE
        Private _IPESingle As IPE_Single
        Private _IPEAngle As IPE_Angle
        Private _IPELine As IPE_Line
        Private _IPEDistance As IPE_Distance
        Private _IPEGeometric As IPE_Geometric
        Private _IPEPoint As IPE_Point
        Private _IPECutPoint As IPE_CutPoint
        Private _IPECurvePoint As IPE_CurvePoint

        Private _IPESurfacePoint As IPE_SurfacePoint
        Private _IsIPESurfacePoint As Boolean

        Private _IPEHole As IPE_Hole
        Private _IsIPEHole As Boolean

        Private _IPEPlane As IPE_Plane
        Private _IsIPEPlane As Boolean

        Private _IPEHighestPoint As IPE_HighestPoint
        Private _IsIPEHighestPoint As Boolean

        Private _IPERectangularHole As IPE_RectangularHole
        Private _IsIPERectangularHole As Boolean

        Private _IPEOblongHole As IPE_OblongHole
        Private _IsIPEOblongHole As Boolean

        Private _IPERoundHole As IPE_RoundHole
        Private _IsIPERoundHole As Boolean

        ''' <summary>
        ''' The group view comes from the same cast-and-flag pattern as the geometric views, so a
        ''' group element can be wrapped and flagged like any other subtype.
        ''' </summary>
        Private _IPEGroup As IPE_Group
        Private _IsIPEGroup As Boolean

        Private _IsIPE As Boolean
        Private _IsIPESingle As Boolean

        Private _IsIPEDistance As Boolean
        Private _IsIPEGeometric As Boolean
        Private _IsIPEPoint As Boolean
        Private _IsIPECutPoint As Boolean
        Private _IsIPECurvePoint As Boolean

        Private _IPESymmetricPoint As ipedms.IPE_SymmetricPoint
        Private _IPEForm As ipedms.IPE_Form
        Private _IsIPESymmetricPoint As Boolean
        Private _IsIPEForm As Boolean
        Private _IsIPEAngle As Boolean
        Private _IsIPELine As Boolean

        ''' <summary>
        ''' In this class only the property setter assigns this dictionary. The constructor leaves
        ''' it Nothing, so callers must assign it before reading it.
        ''' </summary>
        Private _DependentIppFeatureInExecOrderDictionary As Dictionary(Of String, IPE)

        Private _QCSingles As QCSingles
        ''' <summary>
        ''' Among all the properties, only UidPCDCommand raises PropertyChanged when it is set.
        ''' </summary>
        Private _UidPCDCommand As ClsUID

        ''' <summary>
        ''' Inside this constructor, _IPE means the parameter, because the parameter hides the field
        ''' of the same name. The field is reached only through the IPE property.
        ''' </summary>
        Public Sub New(ByVal _IPE As IPE)

            Dim strMethodName As String = $"{ConstClassName} - Sub New()"

            Try
                ' If the argument is Nothing, the first member access here throws. The Catch block
                ' shows the message, construction ends early, and every typed field and flag keeps
                ' its default value.
                With _IPE
                    ' These copies let this object report the same name, IDs and texts as the
                    ' wrapped element wherever it is handled as a plain IPE.
                    Comment_ref = .Comment_ref
                    Description = .Description
                    DisplayID = .DisplayID
                    Extension = .Extension

                    [Function] = .Function
                    History = .History
                    name = .name
                    SystemID = .SystemID
                End With
                ' All the casts below run against this one stored reference. The typed views
                ' therefore share a single object with this reference and are not copies of it.
                IPE = _IPE
                If IPE IsNot Nothing Then
                    IsIPE = True
                End If

                ' GetType returns the most derived runtime type. A round hole passed in as IPE is
                ' therefore recorded as IPE_RoundHole.
                Type = _IPE.GetType
                If IPE Is Nothing Then
                    Throw New Exception("IPE Is Nothing")
                End If

                ' TryCast gives Nothing instead of throwing when the cast fails, so each block
                ' below runs on its own. When one subtype derives from another, both casts succeed
                ' and both flags become True.
                IPESingle = TryCast(IPE, IPE_Single)    '''If it is not a IPESingle it will be nothing
                If IPESingle IsNot Nothing Then
                    IsIPESingle = True
                    ' The geometric view is tried only after the single view succeeds. For any
                    ' element that is not an IPE_Single, IPEGeometric and its flag therefore stay
                    ' Nothing and False.
                    IPEGeometric = TryCast(IPESingle, IPE_Geometric)
                    If IPEGeometric IsNot Nothing Then
                        IsIPEGeometric = True
                    End If
                End If

                IPESymmetricPoint = TryCast(IPE, IPE_SymmetricPoint)
                If IPESymmetricPoint IsNot Nothing Then
                    IsIPESymmetricPoint = True
                End If

                IPEForm = TryCast(IPE, IPE_Form)
                If IPEForm IsNot Nothing Then
                    IsIPEForm = True
                End If

                IPEAngle = TryCast(IPE, IPE_Angle)
                If IPEAngle IsNot Nothing Then
                    IsIPEAngle = True
                End If

                IPELine = TryCast(IPE, IPE_Line)
                If IPELine IsNot Nothing Then
                    IsIPELine = True
                End If


                IPEDistance = TryCast(IPE, IPE_Distance)
                If IPEDistance IsNot Nothing Then
                    IsIPEDistance = True
                End If

                IPEPoint = TryCast(IPE, IPE_Point)
                If IPEPoint IsNot Nothing Then
                    IsIPEPoint = True
                End If

                ' A hole is tested separately from the specific hole kinds, so a specific hole can
                ' set IsIPEHole as well as its own flag when it derives from IPE_Hole.
                IPEHole = TryCast(IPE, IPE_Hole)

                If IPEHole IsNot Nothing Then
                    IsIPEHole = True
                End If


                IPERoundHole = TryCast(IPE, IPE_RoundHole)
                If IPERoundHole IsNot Nothing Then
                    IsIPERoundHole = True
                End If

                IPERectangularHole = TryCast(IPE, IPE_RectangularHole)
                If IPERectangularHole IsNot Nothing Then
                    IsIPERectangularHole = True
                End If

                IPEOblongHole = TryCast(IPE, IPE_OblongHole)
                If IPEOblongHole IsNot Nothing Then
                    IsIPEOblongHole = True
                End If

                IPESurfacePoint = TryCast(IPE, IPE_SurfacePoint)
                If IPESurfacePoint IsNot Nothing Then
                    IsIPESurfacePoint = True
                End If


                IPEGroup = TryCast(IPE, IPE_Group)
                If IPEGroup IsNot Nothing Then
                    IsIPEGroup = True
                End If

                IPECutPoint = TryCast(IPE, IPE_CutPoint)
                If IPECutPoint IsNot Nothing Then
                    IsIPECutPoint = True
                End If

                IPECurvePoint = TryCast(IPE, IPE_CurvePoint)
                If IPECurvePoint IsNot Nothing Then
                    IsIPECurvePoint = True
                End If


                IPEPlane = TryCast(IPE, IPE_Plane)
                If IPEPlane IsNot Nothing Then
                    IsIPEPlane = True
                End If


                IPELine = TryCast(IPE, IPE_Line)
                If IPELine IsNot Nothing Then
                    IsIPELine = True
                End If

                IPEHighestPoint = TryCast(IPE, IPE_HighestPoint)
                If IPEHighestPoint IsNot Nothing Then
                    IsIPEHighestPoint = True
                End If


                ' This check compares the exact runtime type name and ignores the casts above. A
                ' type derived from a listed type, or one that is exactly IPE_Single or
                ' IPE_Geometric, falls to Case Else even though some of its typed views were set.
                Select Case _IPE.GetType.Name
                    Case "IPE_SymmetricPoint"
                        Exit Select
                    Case "IPE_Form"
                        Exit Select
                    Case "IPE_Angle"
                        Exit Select
                    Case "IPE_Line"
                        Exit Select
                    Case "IPE_Distance"
                        Exit Select
                    Case "IPE_Point"
                        Exit Select
                    Case "IPE_Hole"
                        Exit Select
                    Case "IPE_RoundHole"
                        Exit Select
                    Case "IPE_RectangularHole"
                        Exit Select
                    Case "IPE_OblongHole"
                        Exit Select
                    Case "IPE_SurfacePoint"
                        Exit Select
                    Case "IPE_Group"
                        Exit Select
                    Case "IPE_CutPoint"
                        Exit Select
                    Case "IPE_CurvePoint"
                        Exit Select
                    Case "IPE_Plane"
                        Exit Select
                    Case "IPE_HighestPoint"
                        Exit Select
                    Case Else
                        ' The message is only informational: construction carries on and the
                        ' object stays usable with whatever flags were set. The call shows a modal
                        ' WPF message box, so it needs a UI thread.
                        MessageBox.Show($"Unsupported Featuretype = {_IPE.GetType.Name}", strMethodName)
                End Select
            Catch ex As Exception
                ' The exception is shown and swallowed, so the caller still gets an object, which
                ' may be only partly initialized.
                MessageBox.Show(ex.Message, strMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' These properties are plain backing-field accessors with no checks and no events. Setting
        ''' a typed reference later does not update its flag, so the two can disagree if changed
        ''' after construction.
        ''' </summary>
        Public Property Type As Type

            Get
                Return _Type
            End Get
            Set(value As Type)
                _Type = value
            End Set
        End Property
        Public Property IPE As IPE
            Get
                Return _IPE
            End Get
            Set(value As IPE)
                _IPE = value
            End Set
        End Property
        Public Property IPESingle As IPE_Single
            Get
                Return _IPESingle
            End Get
            Set(value As IPE_Single)
                _IPESingle = value
            End Set
        End Property
        Public Property IPEAngle As IPE_Angle
            Get
                Return _IPEAngle
            End Get
            Set(value As IPE_Angle)
                _IPEAngle = value
            End Set
        End Property
        Public Property IPELine As IPE_Line
            Get
                Return _IPELine
            End Get
            Set(value As IPE_Line)
                _IPELine = value
            End Set
        End Property
        Public Property IPEDistance As IPE_Distance
            Get
                Return _IPEDistance
            End Get
            Set(value As IPE_Distance)
                _IPEDistance = value
            End Set
        End Property

        Public Property IPEGeometric As IPE_Geometric
            Get
                Return _IPEGeometric
            End Get
            Set(value As IPE_Geometric)
                _IPEGeometric = value
            End Set
        End Property

        Public Property IPEPoint As IPE_Point
            Get
                Return _IPEPoint
            End Get
            Set(value As IPE_Point)
                _IPEPoint = value
            End Set
        End Property
        Public Property IPECutPoint As IPE_CutPoint
            Get
                Return _IPECutPoint
            End Get
            Set(value As IPE_CutPoint)
                _IPECutPoint = value
            End Set
        End Property
        Public Property IPECurvePoint As IPE_CurvePoint
            Get
                Return _IPECurvePoint
            End Get
            Set(value As IPE_CurvePoint)
                _IPECurvePoint = value
            End Set
        End Property


        Public Property IPESurfacePoint As IPE_SurfacePoint
            Get
                Return _IPESurfacePoint
            End Get
            Set(value As IPE_SurfacePoint)
                _IPESurfacePoint = value
            End Set
        End Property
        ''' <summary>
        ''' Each flag property mirrors whether its typed reference was set by the constructor, but
        ''' nothing keeps the two in step after that.
        ''' </summary>
        Public Property IsIPESurfacePoint As Boolean
            Get
                Return _IsIPESurfacePoint
            End Get
            Set(value As Boolean)
                _IsIPESurfacePoint = value
            End Set
        End Property

        Public Property IPEHole As IPE_Hole
            Get
                Return _IPEHole
            End Get
            Set(value As IPE_Hole)
                _IPEHole = value
            End Set
        End Property
        Public Property IsIPEHole As Boolean
            Get
                Return _IsIPEHole
            End Get
            Set(value As Boolean)
                _IsIPEHole = value
            End Set
        End Property

        Public Property IPEPlane As IPE_Plane
            Get
                Return _IPEPlane
            End Get
            Set(value As IPE_Plane)
                _IPEPlane = value
            End Set
        End Property
        Public Property IsIPEPlane As Boolean
            Get
                Return _IsIPEPlane
            End Get
            Set(value As Boolean)
                _IsIPEPlane = value
            End Set
        End Property

        Public Property IPEHighestPoint As IPE_HighestPoint
            Get
                Return _IPEHighestPoint
            End Get
            Set(value As IPE_HighestPoint)
                _IPEHighestPoint = value
            End Set
        End Property
        Public Property IsIPEHighestPoint As Boolean
            Get
                Return _IsIPEHighestPoint
            End Get
            Set(value As Boolean)
                _IsIPEHighestPoint = value
            End Set
        End Property

        Public Property IPERectangularHole As IPE_RectangularHole
            Get
                Return _IPERectangularHole
            End Get
            Set(value As IPE_RectangularHole)
                _IPERectangularHole = value
            End Set
        End Property
        Public Property IsIPERectangularHole As Boolean
            Get
                Return _IsIPERectangularHole
            End Get
            Set(value As Boolean)
                _IsIPERectangularHole = value
            End Set
        End Property

        Public Property IPEOblongHole As IPE_OblongHole
            Get
                Return _IPEOblongHole
            End Get
            Set(value As IPE_OblongHole)
                _IPEOblongHole = value
            End Set
        End Property
        Public Property IsIPEOblongHole As Boolean
            Get
                Return _IsIPEOblongHole
            End Get
            Set(value As Boolean)
                _IsIPEOblongHole = value
            End Set
        End Property

        Public Property IPERoundHole As IPE_RoundHole
            Get
                Return _IPERoundHole
            End Get
            Set(value As IPE_RoundHole)
                _IPERoundHole = value
            End Set
        End Property
        Public Property IsIPERoundHole As Boolean
            Get
                Return _IsIPERoundHole
            End Get
            Set(value As Boolean)
                _IsIPERoundHole = value
            End Set
        End Property

        Public Property IPEGroup As IPE_Group
            Get
                Return _IPEGroup
            End Get
            Set(value As IPE_Group)
                _IPEGroup = value
            End Set
        End Property
        Public Property IsIPEGroup As Boolean
            Get
                Return _IsIPEGroup
            End Get
            Set(value As Boolean)
                _IsIPEGroup = value
            End Set
        End Property


        ''' <summary>
        ''' IsIPE is set True whenever construction gets past the first member access, because by
        ''' then the wrapped reference is known not to be Nothing.
        ''' </summary>
        Public Property IsIPE As Boolean
            Get
                Return _IsIPE
            End Get
            Set(value As Boolean)
                _IsIPE = value
            End Set
        End Property
        Public Property IsIPESingle As Boolean
            Get
                Return _IsIPESingle
            End Get
            Set(value As Boolean)
                _IsIPESingle = value
            End Set
        End Property
        Public Property IsIPEDistance As Boolean
            Get
                Return _IsIPEDistance
            End Get
            Set(value As Boolean)
                _IsIPEDistance = value
            End Set
        End Property
        Public Property IsIPEGeometric As Boolean
            Get
                Return _IsIPEGeometric
            End Get
            Set(value As Boolean)
                _IsIPEGeometric = value
            End Set
        End Property
        Public Property IsIPEPoint As Boolean
            Get
                Return _IsIPEPoint
            End Get
            Set(value As Boolean)
                _IsIPEPoint = value
            End Set
        End Property
        Public Property IsIPECutPoint As Boolean
            Get
                Return _IsIPECutPoint
            End Get
            Set(value As Boolean)
                _IsIPECutPoint = value
            End Set
        End Property
        Public Property IsIPECurvePoint As Boolean
            Get
                Return _IsIPECurvePoint
            End Get
            Set(value As Boolean)
                _IsIPECurvePoint = value
            End Set
        End Property

        Public Property IPESymmetricPoint As ipedms.IPE_SymmetricPoint
            Get
                Return _IPESymmetricPoint
            End Get
            Set(value As ipedms.IPE_SymmetricPoint)
                _IPESymmetricPoint = value
            End Set
        End Property
        Public Property IPEForm As ipedms.IPE_Form
            Get
                Return _IPEForm
            End Get
            Set(value As ipedms.IPE_Form)
                _IPEForm = value
            End Set
        End Property


        Public Property IsIPESymmetricPoint As Boolean
            Get
                Return _IsIPESymmetricPoint
            End Get
            Set(value As Boolean)
                _IsIPESymmetricPoint = value
            End Set
        End Property
        Public Property IsIPEForm As Boolean
            Get
                Return _IsIPEForm
            End Get
            Set(value As Boolean)
                _IsIPEForm = value
            End Set
        End Property

        Public Property IsIPEAngle As Boolean
            Get
                Return _IsIPEAngle
            End Get
            Set(value As Boolean)
                _IsIPEAngle = value
            End Set
        End Property
        Public Property IsIPELine As Boolean
            Get
                Return _IsIPELine
            End Get
            Set(value As Boolean)
                _IsIPELine = value
            End Set
        End Property

        ''' <summary>
        ''' The String key and IPE value types are the only constraints the code puts on this
        ''' dictionary. No ordering or content is enforced here.
        ''' </summary>
        Public Property DependentIppFeatureInExecOrderDictionary As Dictionary(Of String, IPE)
            Get
                Return _DependentIppFeatureInExecOrderDictionary
            End Get
            Set(value As Dictionary(Of String, IPE))
                _DependentIppFeatureInExecOrderDictionary = value
            End Set
        End Property

        Public Property QCSingles As QCSingles
            Get
                Return _QCSingles
            End Get
            Set(value As QCSingles)
                _QCSingles = value
            End Set
        End Property

        ''' <summary>
        ''' This setter notifies listeners, such as WPF bindings, that UidPCDCommand changed. The
        ''' other properties do not.
        ''' </summary>
        Public Property UidPCDCommand() As ClsUID
            Get
                Return _UidPCDCommand
            End Get
            Set(ByVal value As ClsUID)
                _UidPCDCommand = value
                ' The string passed here must match the property name exactly, or bindings
                ' listening for UidPCDCommand will not refresh.
                OnPropertyChanged("UidPCDCommand")
            End Set
        End Property
        ''' <summary>
        ''' Returns the MainAxis of the first typed view that is set, checking hole, then point,
        ''' then plane, then line. For an element that is both a hole and a point, the hole's axis
        ''' wins.
        ''' </summary>
        Public Function GetNominalVector() As ipedms.Vector3D
            Dim Result As ipedms.Vector3D = Nothing
            Try
                If Me.IPEHole IsNot Nothing Then
                    Result = Me.IPEHole.MainAxis
                    ' Exit Try jumps to the code after End Try, so the later checks and the throw
                    ' are skipped and Result is returned.
                    Exit Try
                End If

                If Me.IPEPoint IsNot Nothing Then
                    Result = Me.IPEPoint.MainAxis
                    Exit Try
                End If

                If Me.IPEPlane IsNot Nothing Then
                    Result = Me.IPEPlane.MainAxis
                    Exit Try
                End If


                If Me.IPELine IsNot Nothing Then
                    Result = Me.IPELine.MainAxis
                    Exit Try
                End If


                ' The throw is raised only so that the Catch block shows a message. The function
                ' still returns Nothing to the caller and does not throw.
                Throw New Exception("Can't get the nominal vector for feature - " & Me.name)
            Catch ex As Exception
                MessageBox.Show(ex.Message, $"{NameOf(IppDmsFeature)} - {NameOf(GetNominalVector)}()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Result
        End Function
        ''' <summary>
        ''' The lookup letter is case-sensitive. X, Y and Z read the geometric origin, and D reads
        ''' the round-hole diameter. For example, Y on a geometric element whose origin y is 12.5
        ''' returns 12.5.
        ''' </summary>
        Public Function GetNominalFromAxisLetter(_AxisLetter As String) As Double
            Dim Result As Double = 0.0
            Try
                Select Case _AxisLetter
                    Case "X"
                        ' When the needed typed view is Nothing, the case falls through silently
                        ' and 0.0 is returned, with no message shown.
                        If Me.IPEGeometric IsNot Nothing Then
                            Result = IPEGeometric.Origin.x
                            Exit Try
                        End If
                    Case "Y"
                        If Me.IPEGeometric IsNot Nothing Then
                            Result = IPEGeometric.Origin.y
                            Exit Try
                        End If
                    Case "Z"
                        If Me.IPEGeometric IsNot Nothing Then
                            Result = IPEGeometric.Origin.z
                            Exit Try
                        End If
                    Case "D"
                        If Me.IPERoundHole IsNot Nothing Then
                            ' Only IPE_RoundHole supplies a diameter here. A D request on any
                            ' other kind of hole returns 0.0.
                            Result = IPERoundHole.Diameter
                            Exit Try
                        End If
                    ' Unknown letters, including lowercase ones, also return 0.0. Callers cannot
                    ' tell this apart from a real zero coordinate.
                    Case Else
                End Select

            Catch ex As Exception
                ' This message appears only for exceptions, for example when Origin itself is
                ' Nothing. The result then stays 0.0.
                MessageBox.Show(ex.Message, $"{NameOf(IppDmsFeature)} - {NameOf(GetNominalFromAxisLetter)}()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Result
        End Function
        ''' <summary>
        ''' Reads the touch direction only from the geometric view. Unlike GetNominalVector, it
        ''' returns Nothing without showing a message when the element is not geometric.
        ''' </summary>
        Public Function GetTouchVector() As ipedms.Vector3D
            Dim Result As ipedms.Vector3D = Nothing
            Try
                If Me.IPEGeometric IsNot Nothing Then
                    Result = Me.IPEGeometric.TouchDirection
                    Exit Try
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, $"{NameOf(IppDmsFeature)} - {NameOf(GetTouchVector)}()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' This event implements INotifyPropertyChanged so that data-binding clients can watch this
        ''' object.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The method is Overridable, so derived classes can add work when a property changes. In
        ''' VB, RaiseEvent does nothing when no handler is attached, so calling this with no
        ''' listeners is harmless.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class   'IppDmsFeature
End Namespace
