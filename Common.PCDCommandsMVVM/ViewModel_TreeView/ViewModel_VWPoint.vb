' Wraps a PCDLRN command as a tree-view node whose displayed values come from a ClsVWFeature read
' from that command or handed in ready-made. The three constructors differ in error handling: the
' wrapper-based one catches exceptions and shows them in a message box, while the other two let
' them reach the caller. Almost every property forwards to the feature and returns its type's
' default value when the feature is Nothing. The XYZ and IJK properties instead build a fresh
' PCDLRN PointData COM object on each read. LoadChildren swaps the placeholder child for a node
' listing the command's toolkit internal commands.
Imports System.Windows
Imports Common.ProcessINSFile.ProcessINSFile

Namespace ViewModel_TreeView


    Public Class ViewModel_VWPoint
        Inherits ViewModel_PCDCommand_Base
        '=== GLOBALS ================================================================================================================
        Protected _Type As String

        ''' <summary>
        ''' The initializer runs before any constructor body, so _Point starts as a blank feature
        ''' and the constructors overwrite it.
        ''' </summary>
        Private ReadOnly _Point As New ClsVWFeature
        Private ReadOnly _PCDCmd As PCDLRN.Command
        Private ReadOnly i_AsyncWorker As System.ComponentModel.BackgroundWorker = Nothing

        '=== CONSTRUCTORS ===========================================================================================================
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Expects a PCD Command
        ''' </summary>
        ''' <param name="_wPCDCmd"></param>
        ''' <param name="parent"></param>
        Public Sub New(_wPCDCmd As Common.PCDWrapper.ClsCommandWrapper, parent As ViewModel_TreeView_Base)
            MyBase.New(_wPCDCmd, parent, True)

            Try
                _PCDCmd = _wPCDCmd.Cmd

                ' No type is given here. If the read throws, _Point keeps the blank instance from
                ' its initializer, and the error is only reported to the user.
                _Point = ClsVWFeature.Read_VWFeature("", _PCDCmd, Nothing)

                Dim imgs = Image
            Catch ex As Exception
                ' The caption reads "ViewModel_VWPoint - Sub New(1)", which tells the user which
                ' constructor failed.
                Dim sCaption As String = String.Format("{0} - {1}", "ViewModel_VWPoint", "Sub New(1)")
                MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Expects a PCD Command
        ''' </summary>
        ''' <param name="parent"></param>
        Public Sub New(PCDCmd As PCDLRN.Command, parent As ViewModel_TreeView_Base, sType As String)
            ' This constructor has no Try block, so an exception from reading the feature
            ' propagates to whoever builds the node.
            MyBase.New(PCDCmd, parent, True)

            _PCDCmd = PCDCmd

            ' sType is only forwarded to the reader; the Type property is not set from it.
            _Point = ClsVWFeature.Read_VWFeature(sType, _PCDCmd, Nothing)

            ' The node starts collapsed. The first constructor leaves IsExpanded at whatever the
            ' base sets.
            IsExpanded = False
        End Sub

        ''' <summary>
        ''' Loads a point directly from Classes
        ''' </summary>
        ''' <param name="_wPCDCmd"></param>
        ''' <param name="VWFeature"></param>
        Public Sub New(_wPCDCmd As Common.PCDWrapper.ClsCommandWrapper, VWFeature As ClsVWFeature)
            ' Uses the two-argument base constructor with no parent node.
            MyBase.New(_wPCDCmd, Nothing)

            _PCDCmd = _wPCDCmd.Cmd
            ' The given feature is used as it is and not re-read from the command, so its values
            ' reflect whatever the caller loaded.
            _Point = VWFeature

            IsExpanded = False
        End Sub

        '=== PROPERTIES =============================================================================================================
        ''' <summary>
        ''' Der im Command eventuell enthaltene Typ
        ''' </summary>
        Public Property Type As String
            Get
                Return _Type
            End Get
            Set(Value As String)
                _Type = Value
            End Set
        End Property
        ''' <summary>
        ''' Each forwarding getter falls through when _Point is Nothing, so Visual Basic returns the
        ''' default: Nothing for strings and objects, 0 for Double, False for Boolean.
        ''' </summary>
        Public ReadOnly Property ID As String
            Get
                If _Point IsNot Nothing Then Return _Point.ID
            End Get
        End Property
        Public ReadOnly Property T1 As String
            Get
                If _Point IsNot Nothing Then Return _Point.T1
            End Get
        End Property
        Public ReadOnly Property T2 As String
            Get
                If _Point IsNot Nothing Then Return _Point.T2
            End Get
        End Property
        Public ReadOnly Property T3 As String
            Get
                If _Point IsNot Nothing Then Return _Point.T3
            End Get
        End Property
        Public ReadOnly Property ActlThickness As Double
            Get
                If _Point IsNot Nothing Then Return _Point.ActlThickness
            End Get
        End Property
        Public ReadOnly Property Distance As Double
            Get
                If _Point IsNot Nothing Then Return _Point.Distance
            End Get
        End Property
        Public ReadOnly Property ERule As String
            Get
                If _Point IsNot Nothing Then Return _Point.ERule
            End Get
        End Property
        Public ReadOnly Property DimensionID As String
            Get
                If _Point IsNot Nothing Then Return _Point.DimensionID
            End Get
        End Property
        Public ReadOnly Property THEO As oPoint
            Get
                If _Point IsNot Nothing Then Return _Point.THEO
            End Get
        End Property
        Public ReadOnly Property ACTL As oPoint
            Get
                If _Point IsNot Nothing Then Return _Point.ACTL
            End Get
        End Property
        Public ReadOnly Property DimAxis_X As oTol
            Get
                If _Point IsNot Nothing Then Return _Point.DimAxis_X
            End Get
        End Property
        Public ReadOnly Property DimAxis_Y As oTol
            Get
                If _Point IsNot Nothing Then Return _Point.DimAxis_Y
            End Get
        End Property
        Public ReadOnly Property DimAxis_Z As oTol
            Get
                If _Point IsNot Nothing Then Return _Point.DimAxis_Z
            End Get
        End Property
        Public ReadOnly Property DimAxis_RT As oTol
            Get
                If _Point IsNot Nothing Then Return _Point.DimAxis_RT
            End Get
        End Property
        Public ReadOnly Property DimAxis_D As oTol
            Get
                If _Point IsNot Nothing Then Return _Point.DimAxis_D
            End Get
        End Property
        ''' <summary>
        ''' Unlike the other flags this is Boolean?, so a missing feature yields Nothing rather than
        ''' False.
        ''' </summary>
        Public ReadOnly Property IsDimensionX As Boolean?
            Get
                If _Point IsNot Nothing Then Return _Point.IsDimensionX
            End Get
        End Property
        Public ReadOnly Property IsDimensionY As Boolean
            Get
                If _Point IsNot Nothing Then Return _Point.IsDimensionY
            End Get
        End Property
        Public ReadOnly Property IsDimensionZ As Boolean
            Get
                If _Point IsNot Nothing Then Return _Point.IsDimensionZ
            End Get
        End Property
        Public ReadOnly Property IsDimensionD As Boolean
            Get
                If _Point IsNot Nothing Then Return _Point.IsDimensionD
            End Get
        End Property
        Public ReadOnly Property IsDimensionRT As Boolean
            Get
                If _Point IsNot Nothing Then Return _Point.IsDimensionRT
            End Get
        End Property
        ''' <summary>
        ''' Each read creates a new PointData through CreateObject, sets its XYZ from THEO and
        ''' returns it wrapped in Wrapper_PCDPointData. THEO must be set, and callers reading twice
        ''' get two distinct objects.
        ''' </summary>
        Public ReadOnly Property TheoXYZ As PCDLRN.PointData
            Get
                If _Point IsNot Nothing Then
                    Dim pt = CType(CreateObject("PCDLRN.Pointdata"), PCDLRN.PointData)
                    pt.XYZ(_Point.THEO.X, _Point.THEO.Y, _Point.THEO.Z)

                    Return New Wrapper_PCDPointData(pt)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Same as TheoXYZ but fills the I, J, K direction components of THEO through IJK.
        ''' </summary>
        Public ReadOnly Property TheoIJK As PCDLRN.PointData
            Get
                If _Point IsNot Nothing Then
                    Dim pt = CType(CreateObject("PCDLRN.Pointdata"), PCDLRN.PointData)
                    pt.IJK(_Point.THEO.I, _Point.THEO.J, _Point.THEO.K)

                    Return New Wrapper_PCDPointData(pt)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Same construction as TheoXYZ, using the actual point ACTL instead of THEO.
        ''' </summary>
        Public ReadOnly Property ActlXYZ As PCDLRN.PointData
            Get
                If _Point IsNot Nothing Then
                    Dim pt = CType(CreateObject("PCDLRN.Pointdata"), PCDLRN.PointData)
                    pt.XYZ(_Point.ACTL.X, _Point.ACTL.Y, _Point.ACTL.Z)

                    Return New Wrapper_PCDPointData(pt)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Direction counterpart of ActlXYZ, taken from ACTL's I, J, K.
        ''' </summary>
        Public ReadOnly Property ActlIJK As PCDLRN.PointData
            Get
                If _Point IsNot Nothing Then
                    Dim pt = CType(CreateObject("PCDLRN.Pointdata"), PCDLRN.PointData)
                    pt.IJK(_Point.ACTL.I, _Point.ACTL.J, _Point.ACTL.K)

                    Return New Wrapper_PCDPointData(pt)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Exposes the feature's ReportVector under the name ReportIJK.
        ''' </summary>
        Public ReadOnly Property ReportIJK As oIJK
            Get
                If _Point IsNot Nothing Then Return _Point.ReportVector
            End Get
        End Property
        Public ReadOnly Property Skip As Boolean
            Get
                If _Point IsNot Nothing Then Return _Point.Skip
            End Get
        End Property

        '=== FUNCTIONS ==============================================================================================================
        Protected Overrides Sub LoadChildren()
            Try
                ' Only the placeholder is cleared. A second call without a dummy child would
                ' append another toolkit node next to the existing one.
                If HasDummyChild Then Children.Clear()

                ' After the parameterless constructor _PCDCmd is Nothing, so this line throws and
                ' the error lands in the message box below instead of adding a child.
                Dim vmToolkit As ViewModel_PCDToolkitInternalCommands = New ViewModel_PCDToolkitInternalCommands(_PCDCmd.ToolkitInternalCommands, Me)
                If vmToolkit IsNot Nothing Then MyBase.Children.Add(vmToolkit)
            Catch ex As Exception
                ' The caption names this class and LoadChildren, so a failure while expanding the
                ' node can be told apart from constructor errors.
                Dim sCaption As String = String.Format("{0} - {1}", "ViewModel_VWPoint", "LoadChildren")
                MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class

End Namespace
