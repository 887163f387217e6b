' Models alignment features read from a measurement routine: a collection type holds the features
' plus three lists of feature names, and each feature keeps its command UID, an ID and its comment
' text. The ID is normalised for matching by dropping an "ITEM" dot suffix and a "_PO" or "_PO_N"
' ending, then upper-casing it. ReadStatusFromComment reads CommentOnFeature and the two flags
' IsNebenRPS and IsPunktZurBerechnungDerSymmetrie, so these must be set before it is called.
Option Explicit On
Option Infer Off
Imports System.Windows
Imports Common.PCDWrapper


Namespace ProcessINSFile
''' <summary>
''' The three name lists start empty, and nothing here keeps them in step with the collection's
''' items.
''' </summary>
Public Class clsAlignmentFeaturesFromMeasurementRoutine
    Inherits Collections.ObjectModel.Collection(Of clsAlignmentFeatureFromMeasurementRoutine)

    Public Property LevelFeatureList As New List(Of String)

    Public Property RotateFeatureList As New List(Of String)

    Public Property OriginFeatureList As New List(Of String)

End Class
Public Class clsAlignmentFeatureFromMeasurementRoutine

    Public Enum ENUM_ALIGN_FEATURETYPE
        RPS
        NEBEN_PRS
        NEBEN_NEBEN_RPS
    End Enum

    Public Enum ENUM_NEBENRPS_AXIS
        UNKNOWN
        Fx
        Fy
        Fz
    End Enum

#Region "Properties"
    Public Property Tpye As ENUM_ALIGN_FEATURETYPE

    Public Property ID As String

    Public Property uidFeature As ClsUID

    Public Property IsRPS_Fx As Boolean
    Public Property IsRPS_Fy As Boolean
    Public Property IsRPS_Fz As Boolean

    Public Property CommentOnFeature As String

    Public Property IsNebenRPS As Boolean

    Public Property IsPunktZurBerechnungDerSymmetrie As Boolean

    Public Property NebenRPSAxis As ENUM_NEBENRPS_AXIS = ENUM_NEBENRPS_AXIS.UNKNOWN

#End Region

    ''' <summary>
    ''' ID is copied once here, so replacing uidFeature later does not change ID.
    ''' </summary>
    Public Sub New(uidCommand As ClsUID)
        uidFeature = uidCommand
        ID = uidCommand.ID
    End Sub

    Public ReadOnly Property IndexInPP As String
        Get
            ' uidFeature can be set to Nothing through its setter; the fixed value 999999 is then
            ' returned as the text "999999".
            If uidFeature IsNot Nothing Then
                Return uidFeature.IndexInPP
            Else
                Return 999999
            End If

        End Get

    End Property
    ''' <summary>
    ''' das Muster nach _PO wird abgeschnitten
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property IDInFeatureAndOprList As String
        Get
            Dim arr() As String
            Dim strID As String = ID

            ' Keeps only the part before the first dot when the ID contains "ITEM". The shortened
            ' value is kept in a local copy, so ID itself is not changed.
            If strID.Contains("ITEM") = True Then
                arr = strID.Split(CChar("."))

                strID = arr(0)
            End If

            ' Only the ending "_PO" is removed. An ID ending in "_PO_N"
            ' does not end in "_PO", so only the second check handles it.
            If strID.EndsWith("_PO") Then
                strID = strID.Substring(0, strID.Length - "_PO".Length)
            End If
            If strID.EndsWith("_PO_N") Then
                strID = strID.Substring(0, strID.Length - "_PO_N".Length)
            End If

            ' Example: "p1.ITEM2" becomes "p1", returned as "P1"; "pt12_PO_N" becomes "PT12".
            Return strID.ToUpper
        End Get

    End Property

    ''' <summary>
    ''' ReadStatusFromComment
    ''' </summary>
    Public Function ReadStatusFromComment() As Boolean
        Dim msg As String = (String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "clsAlignmentFeatureFromMeasurementRoutine", "ReadStatusFromComment"))

        ' Any exception is shown in a message box, and the function then returns False.
        Try
            If String.IsNullOrEmpty(CommentOnFeature) = True Then
                ReadStatusFromComment = False
                Exit Function
            End If

            Dim arr() As String

            Dim strStatus As String = String.Empty
            Dim strComment As String
            Dim indexPosOfRPS As Integer

            strComment = CommentOnFeature
            ' Text before the first "RPS" is dropped, so "X_RPS_2_fz" is parsed as "RPS_2_fz".
            If CommentOnFeature.Contains("RPS") = True Then
                indexPosOfRPS = CommentOnFeature.IndexOf("RPS")
                strComment = CommentOnFeature.Substring(indexPosOfRPS)
            End If

            ' Only the first separator found is used, tried in order underscore, space, brackets,
            ' and a status is taken only from exactly three parts: "RPS_2_fz" gives "fz", but
            ' "RPS_2_fz_a" gives none.
            If strComment.Contains("_") = True Then
                arr = strComment.Split(CChar("_"))
                If arr.Length = 3 Then
                    strStatus = arr(2)
                End If
            ElseIf strComment.Contains(" ") = True Then
                arr = strComment.Split(CChar(" "))
                If arr.Length = 3 Then
                    strStatus = arr(2)
                End If
            Else
                ' "RPS[fy]" splits into "RPS", "fy" and an empty string, so the middle part is the
                ' status.
                arr = strComment.Split(CType("[", Char), CType("]", Char))
                If arr.Length = 3 Then
                    strStatus = arr(1)
                End If
            End If

            If Not String.IsNullOrEmpty(strStatus) Then
                ' For any other feature the result is False, even when a status was found.
                If IsNebenRPS = True OrElse IsPunktZurBerechnungDerSymmetrie = True Then
                    If strStatus.StartsWith("f") Then
                        ' Replace removes every "f", and only a remainder of exactly "x", "y" or
                        ' "z" sets an axis; otherwise NebenRPSAxis is unchanged and the result is
                        ' False.
                        strStatus = strStatus.Replace("f", "")
                        Select Case strStatus
                            Case "x"
                                NebenRPSAxis = ENUM_NEBENRPS_AXIS.Fx
                                ReadStatusFromComment = True
                            Case "y"
                                NebenRPSAxis = ENUM_NEBENRPS_AXIS.Fy
                                ReadStatusFromComment = True
                            Case "z"
                                NebenRPSAxis = ENUM_NEBENRPS_AXIS.Fz
                                ReadStatusFromComment = True
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    Public Overrides Function ToString() As String
        ToString = ID

    End Function

End Class
End Namespace
