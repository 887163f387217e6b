' Wraps one profile dimension command from PCDLRN so that its identity, tolerances and first
' referenced feature can be tracked in a change-management collection. The constructor reads the
' live command once and copies the ID, the plus tolerance, the negated minus tolerance and the
' Feat1 reference into fields. Nominal is the only value read live from the dimension command on
' each access. The command handles are NonSerialized, so a serialized copy keeps only the
' tolerances and the referenced-feature list.
Imports PCDLRN

Namespace ProcessINSFile
<Serializable()>
Public Class ChangeManager_ProfileDimensionCommand
    Inherits Common.ProcessINSFile.ProcessINSFile.ChangeManager_DimensionCommandBase

#Region "Declarations"
    <NonSerialized()>
    Private _ID As String
    <NonSerialized()>
    Private _RefId1 As String
    <NonSerialized()>
    Private _RefId2 As String
    <NonSerialized()>
    Private _DimensionCmd As PCDLRN.DimensionCmd
    <NonSerialized()>
    Private _Cmd As PCDLRN.Command

    <NonSerialized()>
    Protected _DISTANCE As PCDLRN.DimensionCmd
    Private _UpTol As Double
    Private _LoTol As Double

    ''' <summary>
    ''' Serialized along with the tolerances. The command constructor starts it as an empty list,
    ''' and the parameterless constructor leaves it Nothing.
    ''' </summary>
    Protected _ReferencedFeatures As List(Of PCDLRN.Command)

    <NonSerialized()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Feat1 As PCDLRN.Command
    <NonSerialized()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Feat2 As PCDLRN.Command
    <NonSerialized()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Feat3 As PCDLRN.Command
#End Region

    ''' <summary>
    ''' Leaves every field at its default, so the command handles and ReferencedFeatures stay
    ''' Nothing until they are assigned through the properties.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal command As PCDLRN.Command)
        Try
            _Cmd = command
            ' This reads through the Cmd property, so _Cmd must already be assigned, as it is on
            ' the line above.
            _DimensionCmd = Cmd.DimensionCommand
            _ID = Cmd.ID
            ' The base-class identifier is built from the same command that this instance wraps.
            _Uid = New Common.PCDWrapper.ClsUID(Cmd)
            _ReferencedFeatures = New List(Of PCDLRN.Command)
            ' DimensionCmd is read through the property, which returns the _DimensionCmd set
            ' earlier in this constructor.
            _UpTol = DimensionCmd.Plus
            ' Minus is negated to give a signed lower limit, so Minus 0.05 gives LoTol -0.05.
            _LoTol = -DimensionCmd.Minus
            ' RefId1 is the key that FindByFeat1 in ChangeManager_ProfileDimensionCommands matches
            ' on.
            _RefId1 = DimensionCmd.Feat1
        Catch ex As Exception
            ' A failure is shown to the user and swallowed. Fields assigned before the failing
            ' step keep their values, and the rest stay at their defaults.
            System.Windows.MessageBox.Show(ex.Message, "ChangeManagerProfileDimensionCommand - Sub New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

#Region "Properties"
    Public Property ID As String
        Get
            Return _ID
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property

    Public Property RefId1 As String
        Get
            Return _RefId1
        End Get
        Set(value As String)
            _RefId1 = value
        End Set
    End Property

    Public Property RefId2 As String
        Get
            Return _RefId2
        End Get
        Set(value As String)
            _RefId2 = value
        End Set
    End Property

    Public Property DimensionCmd As PCDLRN.DimensionCmd
        Get
            Return _DimensionCmd
        End Get
        Set(value As PCDLRN.DimensionCmd)
            _DimensionCmd = value
        End Set
    End Property

    Public Property Cmd As PCDLRN.Command
        Get
            Return _Cmd
        End Get
        Set(value As PCDLRN.Command)
            _Cmd = value
        End Set
    End Property

    Public Property DISTANCE As PCDLRN.DimensionCmd
        Get
            Return _DISTANCE
        End Get
        Set(value As PCDLRN.DimensionCmd)
            _DISTANCE = value
        End Set
    End Property

    Public ReadOnly Property Nominal As Double ' Nominal value of the dimension command
        Get
            ' Read from the live dimension command on every call rather than cached, so
            ' DimensionCmd must be set.
            Nominal = DimensionCmd.NOMINAL
        End Get
    End Property

    Public Property UpTol As Double
        Get
            Return _UpTol
        End Get
        Set(value As Double)
            _UpTol = value
        End Set
    End Property

    Public Property LoTol As Double
        Get
            Return _LoTol
        End Get
        Set(value As Double)
            _LoTol = value
        End Set
    End Property

    Public Property ReferencedFeatures As List(Of PCDLRN.Command)
        Get
            Return _ReferencedFeatures
        End Get
        Set(value As List(Of PCDLRN.Command))
            _ReferencedFeatures = value
        End Set
    End Property

    Public Property Feat1 As PCDLRN.Command
        Get
            Return _Feat1
        End Get
        Set(value As PCDLRN.Command)
            _Feat1 = value
        End Set
    End Property

    Public Property Feat2 As PCDLRN.Command
        Get
            Return _Feat2
        End Get
        Set(value As PCDLRN.Command)
            _Feat2 = value
        End Set
    End Property

    Public Property Feat3 As PCDLRN.Command
        Get
            Return _Feat3
        End Get
        Set(value As PCDLRN.Command)
            _Feat3 = value
        End Set
    End Property

#End Region

End Class
End Namespace
