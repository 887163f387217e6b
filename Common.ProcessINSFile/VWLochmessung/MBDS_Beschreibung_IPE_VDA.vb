Option Explicit On
Option Strict Off

Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Globalization
Imports system.ComponentModel
Imports System.Windows
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile

Namespace VWLochmessung

    ''' <summary>
    ''' Serializable. The parameterless constructor leaves CSVFeature and VWLochMessung as Nothing.
    ''' </summary>
    <Serializable()>
    Public Class clsHitPattern

        ''' <summary>
        ''' Holds the feature passed to the second constructor, whose parameter has the same name
        ''' and hides this field there, so the constructor reaches it through the CSVFeature
        ''' property.
        ''' </summary>
        Private _CSVFeature As ProcessINSFile.ClsCSVFeature
        Private _VWEdgePoint As clsVWEdgePoint
        Private _VWLochMessung As ClsVWLochMessung
        ''' <summary>
        ''' Stays Nothing until Command_CreateHitPattern is first read, then keeps that one command
        ''' for the life of the instance.
        ''' </summary>
        Private _Command_CreateHitPattern As Helper.nRelayCommand.RelayCommand

#Region "Constructor"
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Any exception from ClsVWLochMessung is caught and shown, not rethrown, so the caller
        ''' still gets an instance, with CSVFeature already set and VWLochMessung left as Nothing.
        ''' </summary>
        Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature)
            Dim strErrorMessage As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsHitPattern", "Sub New()")

            Try
                ' CSVFeature must be set first, because VWLochMessung is built from it on the next
                ' line.
                Me.CSVFeature = _CSVFeature
                Me.VWLochMessung = New ClsVWLochMessung(CSVFeature)

                If Me.VWLochMessung Is Nothing Then
                    Throw New Exception(String.Format("VWLochMessung Is Nothing for feature {0}", CSVFeature.ID))
                End If

            Catch ex As Exception
                ' MessageBox.Show blocks until the user closes it, and the constructor then
                ' returns normally.
                MessageBox.Show(ex.Message, strErrorMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Setting this later does not rebuild VWLochMessung, so the two can refer to different
        ''' features if only one of them is replaced.
        ''' </summary>
        Public Property CSVFeature As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        ''' <summary>
        ''' No code in this class assigns it, so it stays Nothing until a caller sets it.
        ''' </summary>
        Public Property VWEdgePoint As clsVWEdgePoint
            Get
                Return _VWEdgePoint
            End Get
            Set(value As clsVWEdgePoint)
                _VWEdgePoint = value
            End Set
        End Property

        ''' <summary>
        ''' Built once in the second constructor from CSVFeature, and the setter replaces it without
        ''' any check.
        ''' </summary>
        Public Property VWLochMessung As ClsVWLochMessung
            Get
                Return _VWLochMessung
            End Get
            Set(value As ClsVWLochMessung)
                _VWLochMessung = value
            End Set
        End Property

        ''' <summary>
        ''' The command is created on first access and reused afterwards. CanExecute always returns
        ''' True. A parameter that is not a ClsCSVFeature raises an error, which is shown in a
        ''' message box.
        ''' </summary>
        Public ReadOnly Property Command_CreateHitPattern As Helper.nRelayCommand.RelayCommand
            Get
                If _Command_CreateHitPattern Is Nothing Then
                    ' The lambda works only on its parameter, because its local CSVFeature hides
                    ' the property of the same name, so the feature held by this instance is not
                    ' used.
                    _Command_CreateHitPattern = New Helper.nRelayCommand.RelayCommand(Sub(obj)
                                                                                          Dim strErrorMessage As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsHitPattern", "Command_CreateHitPattern")

                                                                                          Try
                                                                                              ' TryCast yields Nothing both for a parameter of
                                                                                              ' another type and for a Nothing parameter, and both
                                                                                              ' cases take the error path below.
                                                                                              Dim CSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)

                                                                                              If CSVFeature Is Nothing Then
                                                                                                  Throw New ArgumentNullException("CSVFeature Is Nothing")
                                                                                              End If

                                                                                              Debugger.Break()

                                                                                          Catch ex As Exception
                                                                                              MessageBox.Show(ex.Message, strErrorMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                                                          End Try
                                                                                      End Sub,
                                                                                      Function(obj) True)
                End If

                ' Every read after the first returns the same command instance, so bindings that
                ' captured it stay valid.
                Return _Command_CreateHitPattern
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Pairs a point with a direction vector, and optionally keeps the VectorPoint they came from.
    ''' </summary>
    Public Class ClsVectorPoint

        Private _Center As Math.WAI.Point
        Private _Vector As Math.WAI.Vektor3
        Private _Point As Math.WAI.Point
        ''' <summary>
        ''' Set only by the second constructor; Vector and Point hold what its properties returned
        ''' during construction, and later assignments to VP do not update them.
        ''' </summary>
        Private _VP As Math.WAI.VectorPoint

        Public Property Center() As Math.WAI.Point
            Get
                Return _Center
            End Get
            Set(ByVal value As Math.WAI.Point)
                _Center = value
            End Set
        End Property

        Public Property Vector() As Math.WAI.Vektor3
            Get
                Return _Vector
            End Get
            Set(ByVal value As Math.WAI.Vektor3)
                _Vector = value
            End Set
        End Property

        Public Property Point() As Math.WAI.Point
            Get
                Return _Point
            End Get
            Set(ByVal value As Math.WAI.Point)
                _Point = value
            End Set
        End Property

        Public Property VP() As Math.WAI.VectorPoint
            Get
                Return _VP
            End Get

            Set(value As Math.WAI.VectorPoint)
                _VP = value
            End Set
        End Property

        ''' <summary>
        ''' VP stays Nothing when the instance is built from a separate point and vector.
        ''' </summary>
        Public Sub New(_P As Math.WAI.Point, _V As Math.WAI.Vektor3)
            ' The point and vector are stored as given, and nothing checks that the vector is
            ' non-zero or normalised.
            Vector = _V
            Point = _P
            Center = _Center
        End Sub

        ''' <summary>
        ''' Copies Vector and Point out of the given VectorPoint and also keeps the VectorPoint
        ''' itself in VP.
        ''' </summary>
        Public Sub New(_VP As Math.WAI.VectorPoint)
            Vector = _VP.Vector
            Point = _VP.Point
            ' Written through the property because the parameter _VP hides the field of the same
            ' name inside this constructor.
            Me.VP = _VP
            Center = _Center
        End Sub

    End Class

End Namespace
