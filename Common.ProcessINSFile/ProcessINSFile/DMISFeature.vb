Imports Common.ProcessThePPCommands.PCDCMDBase
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile
    <Serializable>
    Partial Public Class DMISFeature
        ''' <summary>
        ''' Holds the PC-DMIS commands of one feature, the measurement groups built from them and
        ''' the label commands marking its sections. The command list is excluded from
        ''' serialization, so after deserializing Commands is Nothing until assigned again.
        ''' </summary>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Commands As PCDCommandClass
        ''' <summary>
        ''' Unlike _Commands, this field has no NonSerialized attribute, so it is written and
        ''' restored with the feature. Like every backing field here, it is hidden from the debugger
        ''' so that only the matching property is shown.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _MeasuredFeatures As oMeasuredFeatures
        ''' <summary>
        ''' This list has the same type as Commands but is kept apart from it. It is not marked
        ''' NonSerialized, so it survives serialization while Commands does not.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ListOfVWFeature As PCDCommandClass
        ''' <summary>
        ''' The label commands are found by InitializeDMISFeature. They stay Nothing until it runs,
        ''' or if the program has no matching label.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Label_B As PCDLRN.Command
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Label_BK As PCDLRN.Command
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Label_E As PCDLRN.Command
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Label_EK As PCDLRN.Command
        ''' <summary>
        ''' Neither constructor sets this field or _CSVFeatureConstOffPoint. Each stays Nothing
        ''' until a caller assigns it through its property.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As PCDLRN.Command
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeatureConstOffPoint As PCDLRN.Command
        ''' <summary>
        ''' This field refers to the owning feature rather than holding a copy of it. It is
        ''' serialized with this object.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _VWFeature As ClsVWFeature

        ''' <summary>
        ''' VWFeature stays Nothing here. It must be set before InitializeDMISFeature or IsFlipped,
        ''' which read its ID.
        ''' </summary>
        Public Sub New()
            ' All three collections are created here, so a new instance never returns Nothing from
            ' Commands, MeasuredFeatures or ListOfVWFeature.
            _Commands = New Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
            _MeasuredFeatures = New oMeasuredFeatures
            _ListOfVWFeature = New PCDCommandClass
        End Sub

        ''' <summary>
        ''' The three collections start empty and Parent becomes VWFeature.
        ''' </summary>
        Sub New(ByRef Parent As ClsVWFeature)
            ' Parent is passed ByRef, but the constructor only stores the reference and never
            ' assigns to Parent. The caller's variable stays unchanged, and both sides share one
            ' feature object.
            _Commands = New Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
            _MeasuredFeatures = New oMeasuredFeatures
            _ListOfVWFeature = New PCDCommandClass
            _VWFeature = Parent
        End Sub

        ''' <summary>
        ''' The setter stores the given collection as it is, so the caller and this feature then
        ''' work on the same list. Assigning Nothing is accepted and leaves Commands empty of any
        ''' list.
        ''' </summary>
        Public Property Commands As PCDCommandClass
            Get
                Return _Commands
            End Get
            Set(value As PCDCommandClass)
                _Commands = value
            End Set
        End Property

        ''' <summary>
        ''' As with Commands, the setter replaces the whole collection reference without copying it.
        ''' </summary>
        Public Property MeasuredFeatures As oMeasuredFeatures
            Get
                Return _MeasuredFeatures
            End Get
            Set(value As oMeasuredFeatures)
                _MeasuredFeatures = value
            End Set
        End Property

        Public Property ListOfVWFeature As PCDCommandClass
            Get
                Return _ListOfVWFeature
            End Get
            Set(value As PCDCommandClass)
                _ListOfVWFeature = value
            End Set
        End Property

        ''' <summary>
        ''' The four label setters accept any command without checking it. Assigning one overrides
        ''' what InitializeDMISFeature found, until that method runs again.
        ''' </summary>
        Public Property Label_B As PCDLRN.Command
            Get
                Return _Label_B
            End Get
            Set(value As PCDLRN.Command)
                _Label_B = value
            End Set
        End Property

        Public Property Label_BK As PCDLRN.Command
            Get
                Return _Label_BK
            End Get
            Set(value As PCDLRN.Command)
                _Label_BK = value
            End Set
        End Property

        Public Property Label_E As PCDLRN.Command
            Get
                Return _Label_E
            End Get
            Set(value As PCDLRN.Command)
                _Label_E = value
            End Set
        End Property

        Public Property Label_EK As PCDLRN.Command
            Get
                Return _Label_EK
            End Get
            Set(value As PCDLRN.Command)
                _Label_EK = value
            End Set
        End Property

        ''' <summary>
        ''' The getter only returns the stored command. It does not look anything up, so it gives
        ''' Nothing when nothing has been assigned.
        ''' </summary>
        Public Property CSVFeature As PCDLRN.Command
            Get
                Return _CSVFeature
            End Get
            Set(value As PCDLRN.Command)
                _CSVFeature = value
            End Set
        End Property

        Public Property CSVFeatureConstOffPoint As PCDLRN.Command
            Get
                Return _CSVFeatureConstOffPoint
            End Get
            Set(value As PCDLRN.Command)
                _CSVFeatureConstOffPoint = value
            End Set
        End Property

        ''' <summary>
        ''' The setter only swaps the reference. Labels found earlier from the previous feature's ID
        ''' keep their values until InitializeDMISFeature runs again.
        ''' </summary>
        Public Property VWFeature As ClsVWFeature
            Get
                Return _VWFeature
            End Get
            Set(value As ClsVWFeature)
                _VWFeature = value
            End Set
        End Property

    End Class
End Namespace
