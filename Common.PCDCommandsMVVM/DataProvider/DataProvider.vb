' Supplies PC-DMIS automation objects to the view models through shared functions. Two functions
' connect through the PCDConnect helper, keep the application object in m_PCD, and return the
' command collection of the active part program. They return Nothing when there is no connection
' or no open part program. Get_DMISMatrix builds a DmisMatrix from fixed literal offset and axis
' values. Each function catches exceptions and shows the message in a warning box titled with its
' own name. The connecting functions reconnect on every call, so no call order is needed.
Imports PCDLRN
Imports System.Windows
Namespace DataProvider
Public Class DataProvider

    Public Shared Function Get_VM_Feature() As Commands
        Get_VM_Feature = Nothing
        Try
            Dim bPCDConnected As Boolean
            Dim bMergeMode As Boolean
            Dim strMergeFileName As String = ""
            ' Only bPCDConnected is checked afterwards; the merge mode and merge file name the
            ' helper receives are not used here.
            m_PCD = Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors(bPCDConnected, bMergeMode, strMergeFileName)
            If bPCDConnected = True Then
                Dim objPP As PartProgram = m_PCD.ActivePartProgram
                ' With no active part program the result stays Nothing rather than raising an
                ' error.
                If objPP Is Nothing = False Then
                    Get_VM_Feature = objPP.Commands
                End If
            End If
        Catch ex As Exception
            ' The assignment of Commands is the last step in the Try, so any caught failure
            ' returns Nothing and callers must test for it.
            System.Windows.MessageBox.Show(ex.Message, "Get_VM_Feature", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same steps as Get_VM_Feature, so both return the same Commands collection of the active part
    ''' program.
    ''' </summary>
    Public Shared Function Get_PPCommands() As Commands
        Get_PPCommands = Nothing
        Try
            Dim bPCDConnected As Boolean
            Dim bMergeMode As Boolean
            Dim strMergeFileName As String = ""
            m_PCD = Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors(bPCDConnected, bMergeMode, strMergeFileName)
            If bPCDConnected = True Then
                Dim objPP As PartProgram = m_PCD.ActivePartProgram
                If objPP Is Nothing = False Then
                    Get_PPCommands = objPP.Commands
                End If
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Get_PPCommands", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
        End Try
    End Function

    Public Shared Function Get_PPCommand() As Common.PCDWrapper.ClsCommandWrapper
        Get_PPCommand = Nothing
        Try
            Get_PPCommand = Nothing
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Get_PPCommand", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
        End Try
    End Function

    Public Shared Function Get_DMISMatrix() As DmisMatrix
        ' The matrix is created through its COM ProgID before the Try, so a failure while filling
        ' it still returns a partly set matrix rather than Nothing.
        Get_DMISMatrix = CreateObject("PCDLRN.DmisMatrix")
        Try
            Dim objPointDataOffset As PointData = CreateObject("PCDLRN.PointData")
            objPointDataOffset.X = 123.456
            objPointDataOffset.Y = -234.567
            objPointDataOffset.Z = -1345.418

            ' The axes are filled with 1–9 in order, primary, secondary, tertiary, whatever part
            ' program is open.
            Dim objPointDataPA As New PointData
            objPointDataPA.X = 1
            objPointDataPA.Y = 2
            objPointDataPA.Z = 3
            Dim objPointDataSA As New PointData
            objPointDataSA.X = 4
            objPointDataSA.Y = 5
            objPointDataSA.Z = 6
            Dim objPointDataTA As New PointData
            objPointDataTA.X = 7
            objPointDataTA.Y = 8
            objPointDataTA.Z = 9

            Get_DMISMatrix.Offset = objPointDataOffset
            Get_DMISMatrix.PrimaryAxis = objPointDataPA
            Get_DMISMatrix.SecondaryAxis = objPointDataSA
            Get_DMISMatrix.TertiaryAxis = objPointDataTA
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Get_DMISMatrix", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
        End Try
    End Function

End Class
End Namespace
