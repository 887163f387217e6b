Namespace ProcessINSFile
    ''' <summary>
    ''' Relative-measurement settings of a command, with the IDs of its X, Y and Z reference
    ''' features.
    ''' </summary>
    <Serializable>
    Public Class oRMEAS
        ''' <summary>
        ''' Type is backed by a plain Integer, and the property converts it to and from RMEAS_TYPE.
        ''' A new instance holds 0, which reads back as RMEAS_OFF.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Type As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _UpdateCase As oRMEAS.RMEAS_UPDATECASE = RMEAS_UPDATECASE.IsUnknown
        ''' <summary>
        ''' IDExport starts as Nothing, and no member of this class sets it from ID or from the axis
        ''' IDs.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IDExport As String

        Property Type As RMEAS_TYPE
            Get
                Return _Type
            End Get
            Set(value As RMEAS_TYPE)
                ' The setter stores the member's integer value, for example 2 for RMEAS_MULTI.
                ' Reading converts it back without any check, so a stored 5 would come back as an
                ' RMEAS_TYPE value that has no name.
                _Type = value
            End Set
        End Property

        Property UpdateCase As RMEAS_UPDATECASE
            Get
                Return _UpdateCase
            End Get
            Set(value As RMEAS_UPDATECASE)
                _UpdateCase = value
            End Set
        End Property

        Property IDExport As String
            Get
                Return _IDExport
            End Get
            Set(value As String)
                _IDExport = value
            End Set
        End Property

        ''' <summary>
        ''' Returns ID unchanged.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public ReadOnly Property ShortID As String
            Get
                Return GetInnerID()

            End Get
        End Property

        ''' <summary>
        ''' ShortID reads this field through GetInnerID, so it returns Nothing while ID has not been
        ''' set.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ID As String
        Property ID As String
            Get
                Return _ID
            End Get
            Set(value As String)
                _ID = value
            End Set
        End Property

        Private Function GetInnerID() As String
            Return ID
        End Function

        ''' <summary>
        ''' IDX, IDY and IDZ are independent of each other and of ID. Each one starts as Nothing
        ''' until it is assigned.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IDX As String
        Property IDX As String
            Get
                Return _IDX
            End Get
            Set(value As String)
                _IDX = value
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IDY As String
        Property IDY As String
            Get
                Return _IDY
            End Get
            Set(value As String)
                _IDY = value
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IDZ As String
        Property IDZ As String
            Get
                Return _IDZ
            End Get
            Set(value As String)
                _IDZ = value
            End Set
        End Property

#Region " Constructors "

        ''' <summary>
        ''' No fields are set here, so a new instance has Type RMEAS_OFF, UpdateCase IsUnknown and
        ''' every ID property set to Nothing.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

        ''' <summary>
        ''' IsUnknown is the default for new instances.
        ''' </summary>
        Public Enum RMEAS_UPDATECASE
            IsUnknown
            IsAutoFeatureReferencesAutoFeature
        End Enum

        ''' <summary>
        ''' The type is kept as its integer position in a serializable class. Reordering or
        ''' inserting members changes the meaning of stored data.
        ''' </summary>
        Public Enum RMEAS_TYPE
            ''' <summary>
            ''' Stored values are RMEAS_OFF = 0, RMEAS_SINGLE = 1 and RMEAS_MULTI = 2.
            ''' </summary>
            RMEAS_OFF
            RMEAS_SINGLE
            RMEAS_MULTI
        End Enum

    End Class

End Namespace
