' Presents a comment command in the tree. The constructor takes the comment part of the command
' and builds a ClsCommentWrapper around the command and its parent program. ID, input and type are
' then read from the comment object on each access, while the comment lines come from the wrapper.
Imports PCDLRN
Imports Common.PCDWrapper

Namespace ViewModel_TreeView
''' <summary>
''' This class provides the viewModel abstraction of a comment command used for the databinding with the WPF GUI.
''' </summary>
Public Class ViewModel_PCDIsComment
    Inherits ViewModel_PCDCommand_Base

    Private ReadOnly PCDComment As PCDLRN.Comment
    Public Property wComment As ClsCommentWrapper

    Sub New(_Cmd As PCDLRN.Command, ByVal parent As ViewModel_TreeView_Base)
        ' Nothing is passed as the parent, so the parent argument is unused here. PCDCmd on the
        ' next lines is the base-class field that this call fills, so it must run first.
        MyBase.New(_Cmd, Nothing)
        PCDComment = PCDCmd.CommentCommand

        wComment = New ClsCommentWrapper(PCDCmd, PCDCmd.Parent)
    End Sub

    Public ReadOnly Property ID As String
        Get
            Return PCDComment.ID
        End Get
    End Property

    Public ReadOnly Property Input As String
        Get
            Return PCDComment.Input
        End Get
    End Property

    Public ReadOnly Property CommentType As String
        Get
            Return PCDComment.CommentType.ToString
        End Get
    End Property

    ''' <summary>
    ''' Returns the wrapper's list itself, so the list is not rebuilt on each read.
    ''' </summary>
    Public ReadOnly Property Comment As List(Of String)
        Get
            Return wComment.CommentLines
        End Get
    End Property
End Class
End Namespace
