''' <summary>
''' Requires implementers to expose two read-write integer UID properties, a system ID and a name.
''' </summary>
Public Interface IMappenItem

    Property PCDUidLo As Integer

    Property PCDUidHi As Integer

    Property SystemID As String

    Property Name As String

End Interface
