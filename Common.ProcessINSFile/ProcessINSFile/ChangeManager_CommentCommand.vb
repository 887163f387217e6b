' Pairs a PCDLRN comment object with a PCDLRN command object so they can be handled together.
Namespace ProcessINSFile
  <Serializable()> _
  Public Class ChangeManager_CommentCommand
#Region " Constructor(s) "

    Public Sub New()

    End Sub 'New
#End Region 'Constructor(s)

#Region "Properties"
    ''' <summary>
    ''' Both fields are NonSerialized, so serializing this class keeps neither object, and after
    ''' deserialization both properties return Nothing.
    ''' </summary>
    <NonSerialized()> _
    Protected _Comment As PCDLRN.Comment
    Public Property Comment() As PCDLRN.Comment
      Get
        Return Me._Comment
      End Get
      Set(ByVal Value As PCDLRN.Comment)
        Me._Comment = Value
      End Set
    End Property

    <NonSerialized()> _
    Protected _Command As PCDLRN.Command
    Public Property Command() As PCDLRN.Command
      Get
        Return Me._Command
      End Get
      Set(ByVal Value As PCDLRN.Command)
        Me._Command = Value
      End Set
    End Property
#End Region

  End Class
End Namespace
