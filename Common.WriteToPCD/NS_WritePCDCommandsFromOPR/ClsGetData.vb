' Reads back data from a measured feature command in a PCDLRN part program. It does so for a given
' CSV feature and the writer object that produced it. The class only stores these two references,
' which come in through the constructor or the properties. Its one function takes a command and
' returns its last target hit, meaning the position, the vector and a generated label. The hit is
' wrapped in the point and vector types used by the hole-measurement classes. All errors are shown
' in a message box instead of being thrown to the caller.
Option Explicit On
Option Strict On

Imports Common.ProcessThePPCommands.ProcesseOBxxx
Imports System.Globalization
Imports Common.ProcessINSFile
Imports System.Windows.Forms

Namespace NS_WritePCDCommandsFromOPR

    Public Class clsGetData

#Region " Declarations Private Properties "

        ''' <summary>
        ''' Protected so derived classes can reach the feature directly, and hidden from debugger
        ''' variable windows; the CSVFeature property exposes the same field.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _WritePCDCommandsFromCSVFeatureClass As NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature

#End Region
        ''' <summary>
        ''' Standard New
        ''' </summary>
        ''' <param name="curCSVFeature"></param>
        ''' <param name="schreibePCDCommandCSVFeatureClass"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
                       ByVal schreibePCDCommandCSVFeatureClass As NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature)

            Const sSubOrFunctionName As String = "clsGetData" & " - " & "Sub New()"

            ' Plain field assignments; the Try only turns an unexpected error into a message box
            ' titled with this constructor's name.
            Try
                _CSVFeature = curCSVFeature
                _WritePCDCommandsFromCSVFeatureClass = schreibePCDCommandCSVFeatureClass
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, sSubOrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Sub


#Region " Declarations Public Property "


        Public Property CSVFeature() As ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(ByVal value As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property WritePCDCommandsFromCSVFeatureClass() As NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature
            Get
                Return _WritePCDCommandsFromCSVFeatureClass
            End Get
            Set(ByVal value As NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature)
                _WritePCDCommandsFromCSVFeatureClass = value
            End Set
        End Property

#End Region '  Declarations Public Property 

#Region " Sub GetLastHitFromContactFeature - Funktioniert im Momment nur bei EinzelPunktMessung "

        ''' <summary>
        ''' Returns Nothing when cmd is Nothing, when it is not a DCC feature, or when any call
        ''' below throws, so callers must check the result before using it.
        ''' </summary>
        Public Function GetLastHitFromContactFeature(ByVal cmd As PCDLRN.Command) As VWLochmessung.clsVWHit

            Dim objVWHit As VWLochmessung.clsVWHit = Nothing

            Const sSubOrFunctionName As String = "GetLastHitFromContactFeature" & " - " & "clsGetData"

            Try
                ' OrElse keeps IsDCCFeature from being read on a null command.
                If cmd Is Nothing OrElse cmd.IsDCCFeature = False Then Return Nothing

                Dim objFeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                ' The hit count doubles as the index of the hit to read, so the highest-numbered
                ' hit is the one taken.
                Dim lngNumHits As Integer = objFeatCmd.NumHits
                Dim oPosition As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                Dim oVector As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

                Dim intDataSet As PCDLRN.FDATA_DATASET = PCDLRN.FDATA_DATASET.FDDS_MEAS
                Dim intPlaneType As PCDLRN.ENUM_PLANE_TYPE = PCDLRN.ENUM_PLANE_TYPE.PLANE_MEAS_NOMINAL
                Dim strDataFrame As String = ""
                ' Reads the measured data set in the active coordinate system, so the result
                ' depends on whichever alignment is active at that point in the program.
                oPosition = objFeatCmd.GetHit(lngNumHits, PCDLRN.FHITDATA_TYPES.FHT_TARGET_POSITION, intDataSet, _
                                              PCDLRN.FDATA_COORDSYS.FCOORDSYS_ACTIVE, strDataFrame, intPlaneType)

                ' Uses the same index and settings as the position, so position and vector belong
                ' to one hit.
                oVector = objFeatCmd.GetHit(lngNumHits, PCDLRN.FHITDATA_TYPES.FHT_TARGET_VECTOR, intDataSet, _
                                            PCDLRN.FDATA_COORDSYS.FCOORDSYS_ACTIVE, strDataFrame, intPlaneType)

                Dim objOPoint As New Math.SOLLETIX.Point(oPosition)
                Dim objOVector As New Math.SOLLETIX.Vektor3(oVector)
                ' For example, three hits on a command whose ID is PNT1 give the label HIT3_PNT1.
                Dim strMyLabel As String = String.Format(CultureInfo.CurrentCulture, "HIT{0}_{1}", _
                                                            lngNumHits.ToString, cmd.ID)

                objVWHit = New VWLochmessung.clsVWHit(objOPoint, objOVector, strMyLabel)

            Catch ex As Exception
                ' After the message the function still returns, and objVWHit is still Nothing
                ' unless the exception came after it was built.
                Windows.Forms.MessageBox.Show(ex.Message, sSubOrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return objVWHit

        End Function
#End Region ' Sub GetLastHitFromContactFeature - Funktioniert im Momment nur bei EinzelPunktMessung 


    End Class

End Namespace
