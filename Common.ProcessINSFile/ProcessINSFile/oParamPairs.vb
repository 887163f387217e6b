' Keeps an ordered list of name/value parameter pairs and copies recognized parameter values into
' an oCSV_MST object as the pairs are inserted. The MST target is fixed at construction. Every Add
' or Insert routes through the overridden InsertItem, which stores the pair first and then sets
' the MST field whose key matches the pair name. Find_ByParamPairName looks up a stored pair by
' exact name. Replacing a pair through the indexer, or removing one, does not touch the MST
' fields.
Option Explicit On

Imports Common.Math
Imports System.Math
Imports System.Globalization
Imports System.Windows
Imports Common.PCDWrapper.clsPCDCmdWrapper

Namespace ProcessINSFile

    ''' <summary>
    ''' Inherits Collection(Of oParamPair), so Add and Insert both end up in the InsertItem override
    ''' below.
    ''' </summary>
    <System.Serializable()> _
    Public Class oParamPairs
        Inherits System.Collections.ObjectModel.Collection(Of oParamPair)

        ''' <summary>
        ''' Set only by the one-argument constructor; with the parameterless constructor it stays
        ''' Nothing and insertions only store pairs.
        ''' </summary>
        Private ReadOnly MST As oCSV_MST

        Public Sub New()
        End Sub

        Public Sub New(_MST As oCSV_MST)
            MST = _MST
        End Sub


        ''' <summary>
        ''' Runs for each Add or Insert, so MST is filled as a side effect of building the list
        ''' rather than by a separate pass.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As oParamPair)
            ' The base insert happens before the mapping, so a pair is kept in the list even if
            ' the mapping below throws, for example when item is Nothing.
            MyBase.InsertItem(index, item)

            Dim sMethodeSignature As String

            ' Builds the caption "oParamPairs - InsertItem" for the message box that reports a
            ' failure.
            sMethodeSignature = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "oParamPairs", "InsertItem")

            Try
                ' Pairs with a null or empty name, or added while MST is Nothing, are stored but not mapped.
                If MST IsNot Nothing AndAlso Not String.IsNullOrEmpty(item.ParamName) Then

                    ' The pair name must match a Case label exactly, otherwise the pair is only
                    ' stored. If two pairs share a name, the one inserted last wins: inserting
                    ' TELRILIN_DIAMETER with 5 and then with 6 leaves MST.TELRILIN_DIAMETER at 6.
                    Select Case item.ParamName

                        Case "TELRILIN_MEASURE_REF"

                            MST.TELRILIN_MEASURE_REF = item.ParamValue

                        Case "TELRILIN_OFFSET_PROBING_PT"

                            MST.TELRILIN_OFFSET_PROBING_PT = item.ParamValue

                        Case "TELRILIN_DIST_PLANE_PT"

                            MST.TELRILIN_DIST_PLANE_PT = item.ParamValue

                        Case "TELRILIN_STANDARDPART"

                            MST.TELRILIN_STANDARDPART = item.ParamValue

                        Case "TELRILIN_OFFSET_PROBING_PT_AA"

                            MST.TELRILIN_OFFSET_PROBING_PT_AA = item.ParamValue

                        Case "TELRILIN_DIAMETER"

                            MST.TELRILIN_DIAMETER = item.ParamValue

                        Case "TELRILIN_DIST_FORM_PT1"

                            MST.TELRILIN_DIST_FORM_PT1 = item.ParamValue

                        Case "TELRILIN_DIST_PRE_PROBING_PT1"

                            MST.TELRILIN_DIST_PRE_PROBING_PT1 = item.ParamValue

                        Case "TELRILIN_DIST_FORM_PT2"

                            MST.TELRILIN_DIST_FORM_PT2 = item.ParamValue

                        Case "TELRILIN_DIST_PRE_PROBING_PT2"

                            MST.TELRILIN_DIST_PRE_PROBING_PT2 = item.ParamValue

                        Case "TELRILIN_DIST_FORM_PT_BK"

                            MST.TELRILIN_DIST_FORM_PT_BK = item.ParamValue

                        Case "TELRILIN_DIST_PRE_PROBING_PT_BK"

                            MST.TELRILIN_DIST_PRE_PROBING_PT_BK = item.ParamValue

                        Case "TELRILIN_THREAD_PITCH"

                            MST.TELRILIN_THREAD_PITCH = item.ParamValue

                        Case "TELRILIN_THREAD_LENGTH"

                            MST.TELRILIN_THREAD_LENGTH = item.ParamValue

                        ' "TELRILIN_THREAD_TYPE_" and "TELRILIN_THREAD_TYPE" are separate keys and fill
                        ' separate fields.
                        Case "TELRILIN_THREAD_TYPE_"

                            MST.TELRILIN_THREAD_TYPE_ = item.ParamValue

                        Case "TELRILIN_ADAPTER_TYPE"

                            MST.TELRILIN_ADAPTER_TYPE = item.ParamValue

                        Case "TELRILIN_ADAPTER_DIAMETER"

                            MST.TELRILIN_ADAPTER_DIAMETER = item.ParamValue

                        Case "TELRILIN_ADAPTER_LENGTH"

                            MST.TELRILIN_ADAPTER_LENGTH = item.ParamValue

                        Case "TELRILIN_ADAPTER_ORIENTATION"

                            MST.TELRILIN_ADAPTER_ORIENTATION = item.ParamValue

                        Case "TELRILIN_ADAPTER_WRENCH_WIDTH"

                            MST.TELRILIN_ADAPTER_WRENCH_WIDTH = item.ParamValue

                        Case "TELRILIN_ADAPTER_WRENCH_LENGTH"

                            MST.TELRILIN_ADAPTER_WRENCH_LENGTH = item.ParamValue

                        Case "TELRILIN_PROBE_BALL_RADIUS"

                            MST.TELRILIN_PROBE_BALL_RADIUS = item.ParamValue

                        ' The key has a dot before the 1, but the value goes to the field whose
                        ' name has an underscore there.
                        Case "TELRILIN_DIST_PLANE_PT.1"

                            MST.TELRILIN_DIST_PLANE_PT_1 = item.ParamValue

                        Case "TELRILIN_THREAD_TYPE"

                            MST.TELRILIN_THREAD_TYPE = item.ParamValue

                        ' This name is matched but sets nothing, so such a pair is only stored.
                        Case "LANROMEX_RMEAS"

                    End Select


                End If
            Catch ex As Exception
                ' The exception is shown and swallowed, so the caller's Add or Insert returns
                ' normally and the pair stays in the list.
                MessageBox.Show(ex.Message, sMethodeSignature, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Search item by the pair name
        ''' </summary>
        ''' <param name="sParamName">Name of the pair to search for
        ''' </param>
        ''' <returns>oParamPair or Nothing</returns>
        Public Function Find_ByParamPairName(sParamName As String) As oParamPair

            ' Stays Nothing unless a match is found, which is the documented "not found" result.
            Dim oElem As oParamPair = Nothing

            Try
                ' Linear scan in insertion order, so with duplicate names the earliest inserted
                ' pair is returned, unlike InsertItem, where the latest one sets the MST field.
                For Each pair As oParamPair In Me
                    ' String.Equals on two strings compares ordinally and case-sensitively; a
                    ' Nothing sParamName matches only a pair whose ParamName is also Nothing.
                    If String.Equals(pair.ParamName, sParamName) Then
                        oElem = pair
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ProcessINSFile - Find_ByParamPairName()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            ' Also reached after an exception, for example a Nothing element in the list, in which
            ' case the result is Nothing unless a match was already set.
            Return oElem

        End Function

    End Class

End Namespace
