' PCDLRN stand-in: the members Common.PCDWrapper (027) and Common.ProcessThePPCommands (015) need
' of the stand-in beyond those written for the other callers.

Namespace PCDLRN

    Partial Public Class Command
        ''' A Command that is the same part-program entry as sameAs: a subclass (Common.PCDWrapper's
        ''' ClsCommandWrapper) reads and writes that entry and is found as that command.
        Protected Sub New(sameAs As Command)
            If sameAs IsNot Nothing Then Data = sameAs.Data
        End Sub

        ''' A new handle on this command (Next/Prev of a handle move that handle only).
        Protected Function NewHandle() As Command
            Return If(Data Is Nothing, Nothing, New Command(Data))
        End Function

        ''' The value of a toggle field as text.
        Public Function GetToggleString(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As String
            Return CStr(GetToggleValue(FieldType, TypeIndex))
        End Function

        ' Kinds of command the in-memory part program does not hold (no type code of them is used).
        Public ReadOnly Property IsArrayIndex As Boolean
        Public ReadOnly Property IsAttach As Boolean
        Public ReadOnly Property IsBasicScan As Boolean
        Public ReadOnly Property IsBundledCommand As Boolean
        Public ReadOnly Property IsCalibration As Boolean
        Public ReadOnly Property IsDimFormat As Boolean
        Public ReadOnly Property IsDimInfo As Boolean
        Public ReadOnly Property IsDisplayMetaFile As Boolean
        Public ReadOnly Property IsExternalCommand As Boolean
        Public ReadOnly Property IsFileIOCommand As Boolean
        Public ReadOnly Property IsLeapfrog As Boolean
        Public ReadOnly Property IsLoadMachine As Boolean
        Public ReadOnly Property IsOptMotion As Boolean
        Public ReadOnly Property IsOptionProbe As Boolean
        Public ReadOnly Property IsScan As Boolean
        Public ReadOnly Property IsStatistic As Boolean
        Public ReadOnly Property IsTempComp As Boolean
    End Class

    Partial Public Interface ICommands
        Default ReadOnly Property Item(NameOrNum As Object) As Command
        Function RemoveCommandRange(FirstCmd As Command, LastCmd As Command) As Boolean
    End Interface

    Partial Public Class Commands
        Private ReadOnly Property ICommands_Item(NameOrNum As Object) As Command Implements ICommands.Item
            Get
                Return Item(NameOrNum)
            End Get
        End Property

        ''' Removes FirstCmd, LastCmd and every command between them.
        Public Function RemoveCommandRange(FirstCmd As Command, LastCmd As Command) As Boolean Implements ICommands.RemoveCommandRange
            Return RemoveRange(IndexOf(FirstCmd), IndexOf(LastCmd))
        End Function
    End Class

    Partial Public Class Variable
        ''' The command a command-valued expression (e.g. GETCOMMAND) refers to; Nothing otherwise.
        Public Property CommandValue As Command
    End Class

    Partial Public Class CadHandle
        ''' The number of the CAD element the handle refers to.
        Public Property CadSequence As Integer
    End Class

End Namespace
