' Holds one index, field type and string value as a mutable record, filled either through the
' three-argument constructor or through the properties afterwards.
Imports PCDLRN

Namespace WriteFeaturesToPP
Public Class PutTextItem
    ''' <summary>
    ''' Protected, so derived classes can reach these backing fields directly, bypassing the
    ''' properties.
    ''' </summary>
    Protected _Index As Integer
    Protected _FIELD_TYPE As ENUM_FIELD_TYPES
    Protected _Value As String

    ''' <summary>
    ''' Leaves the index at zero, the field type at its default and the value at Nothing until the
    ''' properties are set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(Index As Integer, FIELD_TYPE As ENUM_FIELD_TYPES, Value As String)

        Me._Index = Index
        Me._FIELD_TYPE = FIELD_TYPE
        Me._Value = Value

    End Sub


    Public Property Index As Integer
        Get
            Return _Index
        End Get
        Set(value As Integer)
            _Index = value
        End Set
    End Property

    Public Property FIELD_TYPE As ENUM_FIELD_TYPES
        Get
            Return _FIELD_TYPE
        End Get
        Set(value As ENUM_FIELD_TYPES)
            _FIELD_TYPE = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property

End Class
End Namespace
