' Wraps one comment command from the PCDLRN object model so that change-management code can handle
' it through IChangeManagerCommand like other commands. The constructor stores the wrapped Command
' and its owning feature object. Every text property and method then reaches the comment through
' _PCDCmd.CommentCommand and reads or writes its numbered lines. The CSV and OPR properties pick
' out lines that carry the shared CSV indicator, UpdateFidesComment writes such lines back, and
' GetFeatureComments gathers the leading feature-comment lines. Equality rests on the wrapped
' command's ID.
Imports System.Windows
Imports PCDLRN
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile

Namespace ProcessINSFile
    <Serializable()>
    Public Class ChangeManager_CommentCmdClass
        Inherits PCDCommandClass
        Implements IEquatable(Of ChangeManager_CommentCmdClass)
        Implements ProcessINSFile.IChangeManagerCommand

#Region "Member Variables"
        ''' <summary>
        ''' Both fields are NonSerialized, so after deserialization they are Nothing. PCDCmd must be
        ''' set again before any line property or method is used: the properties would throw on the
        ''' CommentCommand access, and the methods would show a warning instead.
        ''' </summary>
        <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        <NonSerialized()> <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _PCDCmd As Command
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Fields are assigned in order inside the Try. If Add throws, the feature reference and
        ''' command type are already set but _PCDCmd stays Nothing. The error is shown as a warning
        ''' rather than raised, so the caller still receives the object.
        ''' </summary>
        Public Sub New(cmdComment As Command, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            MyBase.New
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
                _CommandType = ENUM_VWCMD_TYPE.COMMENT
                Add(cmdComment)

                _PCDCmd = cmdComment
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
#End Region

#Region "Properties"
        Public Property CM_VWFeatureInPCD() As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(ByVal value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>A comment has no nominals: nothing is read or restored, the result is False.</summary>
        Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
            Return False
        End Function
        Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
            Return False
        End Function

        Public Property PCDCmd As Command
            Get
                Return _PCDCmd
            End Get
            Set(ByVal value As Command)
                _PCDCmd = value
            End Set
        End Property

        ''' <summary>
        ''' Only leading OPR lines are skipped, and the first other line ends the scan. If that line
        ''' carries the indicator, its text is returned. Otherwise an empty string is returned.
        ''' </summary>
        Public ReadOnly Property CSVInputLine As String
            Get
                Dim fidesCommentLine As String = String.Empty
                Dim cmtCommand As Comment = _PCDCmd.CommentCommand

                For commentLineNumber As Integer = 1 To 10
                    Dim commentLine As String = cmtCommand.GetLine(commentLineNumber)
                    If commentLine.Contains(SharedPattern.SharedStrings.CSVFidesLineIndicator) Then
                        ' The first six characters are cut off and the rest is trimmed;
                        ' CSVInputLines and OPRInputLine make the same cut.
                        fidesCommentLine = commentLine.Substring(6, commentLine.Length - 6).Trim
                        If fidesCommentLine.Contains("OPR") Then
                            Continue For
                        End If
                    Else
                        Return String.Empty
                    End If
                    Return fidesCommentLine
                Next commentLineNumber

                ' Reached only when all ten lines are indicator lines that contain OPR.
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property CSVInputLines As List(Of String)
            Get
                Dim fidesCommand As New List(Of String)
                Dim cmtCommand As Comment = _PCDCmd.CommentCommand

                For commentLineNumber As Integer = 1 To 10
                    Dim commentLine As String = cmtCommand.GetLine(commentLineNumber)
                    ' Unlike CSVInputLine, a line without the indicator is skipped instead of
                    ' ending the scan, and indicator lines holding OPR are kept. An empty or
                    ' Nothing line ends the read, so at most ten entries come back.
                    If String.IsNullOrEmpty(commentLine) Then
                        Exit For
                    End If
                    If commentLine.Contains(SharedPattern.SharedStrings.CSVFidesLineIndicator) Then
                        fidesCommand.Add(commentLine.Substring(6, commentLine.Length - 6).Trim)
                    End If
                Next commentLineNumber

                Return fidesCommand
            End Get
        End Property

        Public ReadOnly Property OPRInputLine As String
            Get
                Dim fidesCommentLine As String = String.Empty
                Dim cmtCommand As Comment = _PCDCmd.CommentCommand

                Dim commentLineNumber As Integer = 1
                ' Only the first comment line is examined. It must contain both the indicator and
                ' OPR, otherwise the result is empty.
                Dim commentLine As String = cmtCommand.GetLine(commentLineNumber)
                If commentLine.Contains(SharedPattern.SharedStrings.CSVFidesLineIndicator) Then
                    If commentLine.Contains("OPR") Then
                        fidesCommentLine = commentLine.Substring(6, commentLine.Length - 6).Trim
                    End If
                End If

                Return fidesCommentLine
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Errors are shown to the user and the returned value is False.
        ''' </summary>
        Public Function UpdateFidesComment(ByVal _CSVInputLines As List(Of String)) As Boolean
            Dim bReturnValue As Boolean = True
            Try
                Dim ppCmtCmd As Comment = _PCDCmd.CommentCommand

                Dim index As Integer = -1
                For Each cmtLine As String In _CSVInputLines
                    index += 1

                    ppCmtCmd.SetLine(index + 1, SharedPattern.SharedStrings.CSVFidesLineIndicator + " " + cmtLine)
                Next
            Catch ex As Exception
                bReturnValue = False
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass  - UpdateFidesComment()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function

        Public Function GetFeatureComments() As List(Of String)
            Dim toReturn As New List(Of String)
            Try
                Dim cmtCommand As Comment = _PCDCmd.CommentCommand

                ' Collection stops at the first of the first 100 lines that does not start with
                ' the feature-comment indicator, so only the leading run is returned. If an
                ' exception interrupts the loop, the lines gathered so far are returned after the
                ' warning.
                For commentLineNumber As Integer = 1 To 100
                    Dim commentLine As String = cmtCommand.GetLine(commentLineNumber)
                    If Not commentLine.StartsWith(SharedPattern.SharedStrings.IXVIVANIppFeatureCommentIndicator) Then
                        Exit For
                    End If
                    toReturn.Add(commentLine)
                Next commentLineNumber

                Return toReturn
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass  - UpdateFidesComment()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return toReturn
        End Function
#End Region

#Region "Interface"
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim bReturnValue As Boolean = False

            Try
                If obj Is Nothing Then
                    bReturnValue = False
                    Exit Try
                End If

                ' Nothing and objects of another type both give False; a match is handed to the
                ' typed overload below.
                Dim ptcCmd As ChangeManager_CommentCmdClass = TryCast(obj, ChangeManager_CommentCmdClass)
                If ptcCmd Is Nothing Then
                    bReturnValue = False
                Else
                    bReturnValue = Equals(ptcCmd)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass - Equals()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function

        Public Overloads Function Equals(ByVal other As ChangeManager_CommentCmdClass) As Boolean _
            Implements IEquatable(Of ChangeManager_CommentCmdClass).Equals
            Dim bReturnValue As Boolean = False

            Try
                If other Is Nothing Then
                    bReturnValue = False
                    Exit Try
                End If

                ' Two wrappers are equal when their Command IDs are equal, whatever their comment
                ' text or feature reference. Any exception, such as one wrapper lacking a command,
                ' is shown and reported as not equal.
                bReturnValue = PCDCmd.ID.Equals(other.PCDCmd.ID)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass - Equals()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function
#End Region

    End Class
End Namespace
