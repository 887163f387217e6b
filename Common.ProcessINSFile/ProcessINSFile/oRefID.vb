' Records where an ID is used inside a PCD command: the command's ID, its unique ID, and the field
' type and index whose text matches that ID. The constructor works these out from the command type
' by comparing field texts with the searched ID. The public properties give read and write access
' to the stored values.
Imports Common.PCDWrapper

Namespace ProcessINSFile

    Public Class oRefID
        ''' <summary>
        ''' The backing fields are hidden in the debugger, so only the properties show there.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CmdID As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _UID As New ClsUID
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Index As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _FieldType As PCDLRN.ENUM_FIELD_TYPES = Nothing

        Public Sub New()
        End Sub

        Sub New(ByVal Cmd As PCDLRN.Command, ByVal sID As String, FieldType As PCDLRN.ENUM_FIELD_TYPES, Index As Integer)

            CmdID = Cmd.ID
            Cmd.GetUniqueID(UID.Hi, UID.Lo)
            ' The stored index and field type are the ones passed in, unless a field matches sID.
            _Index = Index
            _FieldType = FieldType

            ' For point commands, fields 1 and 2 are checked in order; if both match, the later
            ' check wins and Index becomes 2.
            Select Case Cmd.Type
                Case PCDLRN.OBTYPE.cmdPoint
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_POINT, 1), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_POINT
                        Index = 1
                    End If
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_POINT, 2), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_POINT
                        Index = 2
                    End If

                ' Procedure features always get FT_POINT with index 0, whatever sID is.
                Case PCDLRN.OBTYPE.cmdProcFeature
                    FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_POINT
                    Index = 0
                    CmdID = Cmd.ID

                ' Six fields are checked in turn and the last match wins, so a match on plane
                ' field 1 overrides any line or circle match.
                Case CType(12, PCDLRN.OBTYPE)
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_LINE, 1), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_LINE
                        Index = 1
                    End If
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_LINE, 2), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_LINE
                        Index = 2
                    End If
                    ' Line field 3 is read with GetExpression rather than GetText.
                    If String.Equals(Cmd.GetExpression(PCDLRN.ENUM_FIELD_TYPES.FT_LINE, 3), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_LINE
                        Index = 3
                    End If
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_CIRCLE, 1), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_CIRCLE
                        Index = 1
                    End If
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_CIRCLE, 2), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_CIRCLE
                        Index = 2
                    End If
                    If String.Equals(Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FT_PLANE, 1), sID) Then
                        FieldType = PCDLRN.ENUM_FIELD_TYPES.FT_PLANE
                        Index = 1
                    End If
            End Select
            ' FieldType and Index are ByVal parameters, so the values chosen above are kept only
            ' once they are copied here.
            _Index = Index
            _FieldType = FieldType
        End Sub

        Public Property CmdID As String
            Get
                Return _CmdID
            End Get
            Set(value As String)
                _CmdID = value
            End Set
        End Property

        Property UID As ClsUID
            Get
                Return _UID
            End Get
            Set(value As ClsUID)
                _UID = value
            End Set
        End Property

        Property Index As Integer
            Get
                Return _Index
            End Get
            Set(value As Integer)
                _Index = value
            End Set
        End Property

        Public Property FieldType As PCDLRN.ENUM_FIELD_TYPES
            Get
                Return _FieldType
            End Get
            Set(value As PCDLRN.ENUM_FIELD_TYPES)
                _FieldType = value
            End Set
        End Property

    End Class

End Namespace
