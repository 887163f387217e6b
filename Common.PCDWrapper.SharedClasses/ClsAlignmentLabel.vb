' Builds the label strings that identify an alignment's commands inside a PCDLRN measurement
' routine, and holds the wrapper objects and UIDs found for them. The constructor stores a prefix,
' an ID and a group suffix. The read-only properties combine these values each time they are read.
' ReadFromMeasurementRoutine looks each label up in a Commands collection. It fills the matching
' wrapper and UID properties for every label it finds.
Imports System.Windows
Imports PCDLRN


Public Class ClsAlignmentLabel

#Region "Private properties"
    ''' <summary>
    ''' Used only by Label_S, Label_E and Label_Group; every other label is built from ID alone.
    ''' </summary>
    Private Prefix As String
    Private ID As String
    Private GroupSuffix As String
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The values are stored as given and are not checked, so the labels are only as well formed as
    ''' these three strings.
    ''' </summary>
    Public Sub New(ByVal sPrefix As String, _ID As String, _GroupSuffix As String)
        Prefix = sPrefix
        ID = _ID
        GroupSuffix = _GroupSuffix
    End Sub

#End Region

#Region "Public output Properties"

    ''' <summary>
    ''' With prefix "P" and ID "A1", this gives "P_A1_S"; Label_E gives "P_A1_E" in the same way.
    ''' </summary>
    Public ReadOnly Property Label_S As String
        Get
            Return $"{Prefix}_{ID}_S"
        End Get
    End Property

    Public ReadOnly Property Label_E As String
        Get
            Return $"{Prefix}_{ID}_E"
        End Get
    End Property

    ''' <summary>
    ''' The alignment-step labels leave out the prefix, so two instances with the same ID but
    ''' different prefixes produce the same names here.
    ''' </summary>
    Public ReadOnly Property Label_ALG_Start As String
        Get
            Return $"{ID}_START"

        End Get
    End Property
    Public ReadOnly Property Label_ALG_Done As String
        Get
            Return $"{ID}_DONE"

        End Get
    End Property
    Public ReadOnly Property Label_ALG_AllDone As String
        Get
            Return $"{ID}_ALLDONE"

        End Get
    End Property
    Public ReadOnly Property Label_ALG_Error As String
        Get
            Return $"{ID}_ERROR"

        End Get
    End Property
    Public ReadOnly Property ALG_ExternalFilename As String
        Get
            Return $"{ID}.ALN"

        End Get
    End Property
    ''' <summary>
    ''' With prefix "P", ID "A1" and suffix "G", this gives "P_A1_G"; it is the name looked up for
    ''' the group start command.
    ''' </summary>
    Public ReadOnly Property Label_Group As String
        Get
            Return $"{Prefix}_{ID}_{GroupSuffix}"
        End Get
    End Property

    Public ReadOnly Property Label_ALG_HRPS As String
        Get
            Return $"{ID}_HRPS"
        End Get
    End Property

    Public ReadOnly Property Label_ALG_HRPS_CHK As String
        Get
            Return $"{ID}_HRPS_CHK"
        End Get
    End Property
#End Region

#Region "Public accessors for wrapper objects and UIDs after loading form PCDLRN"
    ''' <summary>
    ''' These are assigned only when ReadFromMeasurementRoutine finds the matching label; a label
    ''' that is not found leaves the property's earlier value in place.
    ''' </summary>
    Public Property uidGroupStart As ClsUID
    Public Property uidGroupEnd As ClsUID
    Public Property uidLabel_S As ClsUID
    Public Property uidLabel_E As ClsUID

    Public Property uidLabel_ALGCommand As ClsUID
    Public Property uidLabel_ALG_Start As ClsUID
    Public Property uidLabel_ALG_Done As ClsUID
    Public Property uidLabel_ALG_AllDone As ClsUID
    Public Property uidLabel_ALG_Error As ClsUID
    Public Property uidLabel_ALG_Hrps As ClsUID
    Public Property uidLabel_ALG_HrpsChk As ClsUID

    Public Property wcmdLabel_S As ClsCommandWrapper
    Public Property wcmdLabel_E As ClsCommandWrapper
    Public Property wcmdStartGroup As ClsCommandWrapper
    Public Property wcmdALGCommand As ClsCommandWrapper
    Public Property wcmdALGDone As ClsCommandWrapper
    Public Property wcmdALGHrps As ClsCommandWrapper
    Public Property wcmdALGAllDone As ClsCommandWrapper


#End Region


#Region "Public Methods"

#Region "Public function ReadOperation: Reads PCD commands from measurement and creates wrapper class objects"

    ''' <summary>
    ''' Looks up seven names in turn: Label_S, Label_E, Label_Group, the bare ID, Done, AllDone and
    ''' HRPS. For each command found, it stores a wrapper and a UID built from that wrapper.
    ''' </summary>
    Public Function ReadFromMeasurementRoutine(cmds As Commands) As Boolean
        Dim Caption As String = $"{NameOf(ClsAlignmentLabel)} - {NameOf(ReadFromMeasurementRoutine)}"
        ' Sets the default result, so the function returns False both after the Nothing guard and
        ' after the Catch block.
        ReadFromMeasurementRoutine = False
        Try
            If cmds Is Nothing Then
                ReadFromMeasurementRoutine = False
                Exit Function
            End If

            ' The code treats a Nothing result from Item as an absent label and skips that pair of
            ' properties.
            Dim cmd As Command = cmds.Item(Label_S)
            If Not cmd Is Nothing Then
                wcmdLabel_S = New ClsCommandWrapper(cmd)
                ' The UID is built from the wrapper converted back to a Command, not from cmd
                ' directly.
                uidLabel_S = New ClsUID(CType(wcmdLabel_S, Command))
            End If
            cmd = cmds.Item(Label_E)
            If Not cmd Is Nothing Then
                wcmdLabel_E = New ClsCommandWrapper(cmd)
                uidLabel_E = New ClsUID(CType(wcmdLabel_E, Command))
            End If

            cmd = cmds.Item(Label_Group)
            If Not cmd Is Nothing Then
                wcmdStartGroup = New ClsCommandWrapper(cmd)
                uidGroupStart = New ClsUID(CType(wcmdStartGroup, Command))
            End If


            ' The alignment command itself is stored under the bare ID, with no prefix or suffix.
            cmd = cmds.Item(ID)
            If Not cmd Is Nothing Then
                wcmdALGCommand = New ClsCommandWrapper(cmd)
                uidLabel_ALGCommand = New ClsUID(CType(wcmdALGCommand, Command))
            End If

            cmd = cmds.Item(Label_ALG_Done)
            If Not cmd Is Nothing Then
                wcmdALGDone = New ClsCommandWrapper(cmd)
                uidLabel_ALG_Done = New ClsUID(CType(wcmdALGDone, Command))
            End If

            cmd = cmds.Item(Label_ALG_AllDone)
            If Not cmd Is Nothing Then
                wcmdALGAllDone = New ClsCommandWrapper(cmd)
                uidLabel_ALG_AllDone = New ClsUID(CType(wcmdALGAllDone, Command))
            End If

            cmd = cmds.Item(Label_ALG_HRPS)
            If Not cmd Is Nothing Then
                wcmdALGHrps = New ClsCommandWrapper(cmd)
                uidLabel_ALG_Hrps = New ClsUID(CType(wcmdALGHrps, Command))
            End If

            ' True means every lookup ran without an exception; it does not mean that any label
            ' was found.
            Return True

        Catch ex As Exception
            ' After the warning is shown, execution reaches End Function and the preset False is
            ' returned.
            MessageBox.Show(ex.Message, Caption, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function
#End Region

#End Region

End Class
