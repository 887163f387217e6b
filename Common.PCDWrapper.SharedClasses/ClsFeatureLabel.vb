' Builds the label strings that mark a feature's commands in a PCDLRN measurement routine, and
' keeps the wrappers and UIDs found for them. The constructor stores a prefix, an ID and a group
' suffix. It also derives the ID part used in the ESP dimension label. ReadFromMeasurementRoutine
' sends each label through CreateWrappedInstanceAndReturnUid. That helper sets one wrapper
' property by reference and returns the matching UID. The UID of the last END_IF is looked up only
' in one case: a Do label exists, its DoEnd label is missing, and an ESP dimension is present.
Imports System.Windows
Imports PCDLRN


Public Class ClsFeatureLabel

#Region "Private properties"
    Private Prefix As String
    Private ID As String
    Private GroupSuffix As String
    ''' <summary>
    ''' Set only in the constructor and read only by Label_ESPDimension.
    ''' </summary>
    Private sESPSubstringID As String
#End Region

#Region "Constructor"
    Public Sub New(ByVal sPrefix As String, _ID As String, _GroupSuffix As String)
        Prefix = sPrefix
        ID = _ID
        GroupSuffix = _GroupSuffix
        ' IPP prefix uses the full ID
        Select Case Prefix
            Case "BMWIPP"
                sESPSubstringID = ID
            Case Else
                If ID.Length = 14 Then
                    sESPSubstringID = ID.Substring(2, 7)
                End If
        End Select
    End Sub

#End Region

#Region "Public output Properties"

    Public ReadOnly Property Group_Definition As String
        Get
            Return $"DEFINITION_{ID}"
        End Get
    End Property

    ''' <summary>
    ''' Built on Label_S, so ID "F1" gives "TMP_F1_S".
    ''' </summary>
    Public ReadOnly Property Label_Tmp_S As String
        Get
            Return $"TMP_{Label_S}"
        End Get
    End Property

    Public ReadOnly Property Label_Tmp_E As String
        Get
            Return $"TMP_{Label_E}"
        End Get
    End Property
    Public ReadOnly Property Label_S As String
        Get
            Return $"{ID}_S"
        End Get
    End Property

    Public ReadOnly Property Label_SK As String
        Get
            Return $"{ID}_SK"

        End Get
    End Property

    Public ReadOnly Property Label_EK As String
        Get
            Return $"{ID}_EK"

        End Get
    End Property

    Public ReadOnly Property Label_E As String
        Get
            Return $"{ID}_E"
        End Get
    End Property

    ''' <summary>
    ''' Unlike the alignment labels, this group label has no prefix: ID "F1" with suffix "G" gives
    ''' "F1_G".
    ''' </summary>
    Public ReadOnly Property Label_Group As String
        Get
            Return $"{ID}_{GroupSuffix}"
        End Get
    End Property

    Public ReadOnly Property Label_Do As String
        Get
            Return $"{ID}_DO"
        End Get
    End Property

    Public ReadOnly Property Label_DoEnd As String
        Get
            Return $"{ID}_DOEND"
        End Get
    End Property
    Public ReadOnly Property Label_ESPDimension As String
        Get
            Return $"ESP_{sESPSubstringID}"
        End Get
    End Property

    ''' <summary>
    ''' Uses the prefix, so prefix "BMWIPP" with ID "F1" gives "BMWIPP_F1". Its result is stored in
    ''' the IXVIVAN-named properties.
    ''' </summary>
    Public ReadOnly Property Label_BWMIppFeature As String
        Get
            Return $"{Prefix}_{ID}"
        End Get
    End Property


#End Region

#Region "Public accessors for wrapper objects and UIDs after loading form PCDLRN"
    Public Property uidGroupStart As ClsUID
    Public Property uidGroupEnd As ClsUID
    Public Property uidLabel_S As ClsUID
    Public Property uidLabel_SK As ClsUID
    Public Property uidLabel_EK As ClsUID
    Public Property uidLabel_E As ClsUID
    Public Property uidLabel_Do As ClsUID
    Public Property uidLabel_DoEnd As ClsUID
    Public Property uidLabel_ESPDimension As ClsUID

    ''' <summary>
    ''' Assigned only when the condition checked in ReadFromMeasurementRoutine holds; otherwise it
    ''' keeps its earlier value.
    ''' </summary>
    Public Property uidLabel_ESPDimension_LastEndIf As ClsUID

    Public Property uidLabel_FeatureCommand As ClsUID
    Public Property uidLabel_IXVIVANIppFeature As ClsUID

    Public Property wcmdLabel_S As ClsCommandWrapper
    Public Property wcmdLabel_SK As ClsCommandWrapper
    Public Property wcmdLabel_EK As ClsCommandWrapper
    Public Property wcmdLabel_E As ClsCommandWrapper
    Public Property wcmdStartGroup As ClsCommandWrapper
    Public Property wcmdLabel_Do As ClsCommandWrapper
    Public Property wcmdLabel_ESPDimension As ClsCommandWrapper
    Public Property wcmdLabel_DoEnd As ClsCommandWrapper
    Public Property wcmdFeatureCommand As ClsCommandWrapper
    Public Property wcmdLabelIXVIVANIppFeature As ClsCommandWrapper


#End Region


#Region "Public Methods"

#Region "Public function ReadOperation: Reads PCD commands from measurement and creates wrapper class objects"

    Public Function ReadFromMeasurementRoutine(cmds As Commands) As Boolean
        Dim Caption As String = $"{NameOf(ClsFeatureLabel)} - {NameOf(ReadFromMeasurementRoutine)}"
        ReadFromMeasurementRoutine = False
        Try
            ' Each wrapper property is passed ByRef, so VB writes the helper's value back into it.
            ' A label that is not found therefore clears any wrapper stored for it before.
            uidLabel_S = CreateWrappedInstanceAndReturnUid(cmds, Label_S, wcmdLabel_S)
            uidLabel_SK = CreateWrappedInstanceAndReturnUid(cmds, Label_SK, wcmdLabel_SK)
            uidLabel_EK = CreateWrappedInstanceAndReturnUid(cmds, Label_EK, wcmdLabel_EK)
            uidLabel_E = CreateWrappedInstanceAndReturnUid(cmds, Label_E, wcmdLabel_E)
            uidGroupStart = CreateWrappedInstanceAndReturnUid(cmds, Label_Group, wcmdStartGroup)

            uidLabel_Do = CreateWrappedInstanceAndReturnUid(cmds, Label_Do, wcmdLabel_Do)
            uidLabel_DoEnd = CreateWrappedInstanceAndReturnUid(cmds, Label_DoEnd, wcmdLabel_DoEnd)
            uidLabel_ESPDimension = CreateWrappedInstanceAndReturnUid(cmds, Label_ESPDimension, wcmdLabel_ESPDimension)


            ' The ESP dimension UID's DimensionUid is searched only when Do was found, DoEnd was
            ' not, and the ESP dimension exists.
            If uidLabel_Do IsNot Nothing AndAlso
                uidLabel_DoEnd Is Nothing AndAlso
                uidLabel_ESPDimension IsNot Nothing Then
                uidLabel_ESPDimension_LastEndIf = uidLabel_ESPDimension.DimensionUid.FindLastEndIfForESPDimensionFromUid()
            End If


            uidLabel_IXVIVANIppFeature = CreateWrappedInstanceAndReturnUid(cmds, Label_BWMIppFeature, wcmdLabelIXVIVANIppFeature)

            ' The feature command itself is looked up under the bare ID.
            uidLabel_FeatureCommand = CreateWrappedInstanceAndReturnUid(cmds, ID, wcmdFeatureCommand)


            ' True means no exception escaped to this level. Missing labels only leave their UID
            ' properties as Nothing.
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, Caption, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

#End Region

#Region "Private function CreateWrappedInstanceAndReturnUid"

    ''' <summary>
    ''' Returns Nothing when the label is not found or when the lookup throws. In both cases the
    ''' caller's UID property ends up as Nothing.
    ''' </summary>
    Private Function CreateWrappedInstanceAndReturnUid(_Cmds As Commands, _Label As String, ByRef wcmd As ClsCommandWrapper) As ClsUID
        Dim Caption As String = $"{NameOf(ClsFeatureLabel)} - {NameOf(CreateWrappedInstanceAndReturnUid)}"
        CreateWrappedInstanceAndReturnUid = Nothing
        Try
            ' The lookup runs before wcmd is cleared, so if Item throws, wcmd keeps the value it
            ' had on entry.
            Dim cmd As Command = _Cmds.Item(_Label)

            wcmd = Nothing
            If cmd IsNot Nothing Then
                wcmd = New ClsCommandWrapper(cmd)
                ' The UID is built from the new wrapper converted back to a Command.
                Return New ClsUID(CType(wcmd, Command))
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' The error is shown here and the function returns Nothing. ReadFromMeasurementRoutine
            ' then carries on with its remaining labels.
            MessageBox.Show(ex.Message, Caption, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

#End Region

#End Region

End Class
