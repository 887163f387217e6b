Option Explicit On
Option Strict On
Imports System.Windows
Imports PCDLRN
Imports Common.BasisKlassen.CST_Klasssen
Imports Common.Math
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper.ClsMeasurementCommand
Imports Common.PCDWrapper

Namespace WriteFeaturesToPP



''' <summary>
''' Writes TELRILIN_ZZ as a constructed offset point from a reference feature.
''' </summary>
Public Class ClsSchreibeDmisLikeTELRILIN
    Public Sub New()
        Dim curFunctionName As String = String.Format("{0} - {1}", "ClsSchreibeDmisLikeTELRILIN", "Sub New()")
    End Sub
#Region "Schreibe TELRILIN_ZZ"
    ''' <summary>
    ''' The reference name comes from the MST parameter TELRILIN_MEASURE_REF. If no reference is
    ''' found, a warning is shown and nothing is written.
    ''' </summary>
    Public Sub SchreibeZZ(ByRef cmd As PCDLRN.Command, curCSVFeature As ClsCSVFeature)
        Dim currentFunctionName As String = String.Format("{0} - {1}", "ClsSchreibeDmisLikeTELRILIN", "SchreibeZZ")
        '-	Schreiben TELRILIN_ZZ (Skizze TELRILIN P_VZZ). Aufzeichnung Compoundrichtung TELRILIN Achse als konstruiertes Merkmal

        'Typische PCD-Ausgabe auf Bohrung
        '*      COMP / IN
        '*      NSDEF / TELRILIN_ZB
        '*      NSID / TELRILIN_ZB , NSFROM / W2 , NSROT / ZY , ZA = 541.2757 , YB = -4.925302 , YBL = *MM , ZB = 54.9743 , ZBL = *MM , XC =
        '*      83.49212 , XCL = *MM

        'NSDEF Kreis abgesetzt - axial
        '        *NSDEF / NSNAM
        '        *NSID / TELRILIN_ZZ, NSFROM / TELRILIN_ZB, NSROT / XZY, XA = 0, YA = 0, ZA = 0, XB = 0, YB = 90, YC =(-1*TELRILIN_ZB.TELRILIN_FLAChW2.TELRILIN_ZZ[J]), ZC =
        '        *TELRILIN_ZB.TELRILIN_FLAChW2.TELRILIN_ZZ[K]
        'NSDEF Kreis mittig - radial
        '        *NSDEF / NSNAM
        '        *NSID / TELRILIN_ZZ, NSFROM / TELRILIN_ZB, NSROT / ZXY, ZA = 0, YB = 0, YBL = *MM, ZB = 0, ZBL = *MM,(-1*TELRILIN_ZB.TELRILIN_FLAChW2.TELRILIN_ZZ[J]), ZC =
        '         *TELRILIN_ZB.TELRILIN_FLAChW2.TELRILIN_ZZ[K], XAL = *MM, YAL = *MM, ZAL = *MM, ZBL = *MM, XCL = *MM, YCL = *MM, ZCL = *MM, NT = NT
        Try

            Dim curCommands As Commands = cmd.Parent
            ' The insertion point is moved only when no XML file was asked for.
            If Not m_IsXMLFileAskedFor Then
                curCommands.InsertionPointAfter(cmd)
                Dim curApplication = curCommands.Parent.Parent.Parent
            End If


            Dim curZZStartFeatureName As String = String.Empty
            Dim curZZStartFeature As ICSVFeature = Nothing
            ' If the parameter occurs more than once, the last value wins. If it is missing, the
            ' name stays empty.
            For Each delem As oParamPair In curCSVFeature.MST.ParamPairs
                Select Case delem.ParamName
                    Case "TELRILIN_MEASURE_REF"
                        curZZStartFeatureName = delem.ParamValue
                End Select
            Next 'ParamDef

            curZZStartFeature = m_AllCSVFeatures.FindCSVFeatureOrOPRByName(curZZStartFeatureName, m_AllCSVFeatures.AllCSVFeaturesAndOperationsInExecutionOrder)
            If curZZStartFeature Is Nothing Then
                MessageBox.Show("Can't find reference feature for TELRILIN_ZZ - " & curCSVFeature.CSVFeatureName, "TELRILIN_ZZ - Missing Reference", MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            Else
                ' The reference may be a CSV feature or an OPR, and for an OPR its CSV feature is
                ' used. If it is neither, Nothing is passed on.
                Dim cpxZZRefStart As ClsCSVFeature = TryCast(curZZStartFeature, ClsCSVFeature)
                If cpxZZRefStart Is Nothing Then
                    Dim curOPR As CSV_OPR = TryCast(curZZStartFeature, CSV_OPR)
                    If curOPR IsNot Nothing Then
                        cpxZZRefStart = curOPR.CSVFeature
                    End If
                End If
                Schreibe_DMISLikeToPP.Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ(cmd, curCSVFeature, cpxZZRefStart)
            End If
            ' The clone is renamed to cmd.ID as it stands after the offset point is written, so
            ' the tolerance check names that point. The original feature keeps its name, and its
            ' ID is passed along.
            Dim curZZFeature As ClsCSVFeature = TryCast(curCSVFeature.Clone, ClsCSVFeature)
            curZZFeature.CSVFeatureName = cmd.ID
            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curZZFeature, Nothing, , curCSVFeature.ID)

        Catch ex As Exception
            MessageBox.Show(ex.Message, currentFunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


#End Region ' Schreiben TELRILIN_ZZ

End Class


End Namespace
