Imports System.Windows.Forms
Imports PCDLRN
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace NS_WritePCDCommandsFromOPR

    ''' <summary>
    ''' Writes one construction of a CSV feature after cmd: the command of type Typ named sID on
    ''' the reference features sRefIDs (in that order). cmd and the insertion point move on to it.
    ''' </summary>
    Friend Module Module_Konstruktion
        Friend Function SchreibeKonstruktion(ByRef cmd As Command, CSVFeature As ClsCSVFeature, Typ As OBTYPE, sID As String, ParamArray sRefIDs() As String) As Command
            Dim cmds As Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(Typ, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.ID = sID
            For i As Integer = 0 To sRefIDs.Length - 1
                cmd.PutText(sRefIDs(i), ENUM_FIELD_TYPES.FIELD_FEAT_1, i + 1)
            Next
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SET_EXECUTE, 0)
            cmd.FeatureCommand.Evaluate()
            cmd.Compute()
            cmd.ReDraw()
            Dim oUid As New oCmdUid
            cmd.GetUniqueID(oUid.Hi, oUid.Lo)
            m_AddedFeatures.Add(oUid)
            cmds.InsertionPointAfter(cmd)
            Return cmd
        End Function

        ''' <summary>The CSV feature's name for the output construction, else the next free ID of that kind.</summary>
        Friend Function KonstruktionsID(CSVFeature As ClsCSVFeature, IsAusgabe As Boolean, Typ As GetID.ENUM_GETNEXTID_TYPE) As String
            If IsAusgabe Then Return CSVFeature.CSVFeatureName
            Return GetID.GetNextID(CSVFeature, Typ)
        End Function

        Friend Sub ZeigeFehler(ex As Exception, sKlasse As String, sMethode As String)
            MessageBox.Show(ex.Message, String.Format("{0} - {1}", sKlasse, sMethode), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub
    End Module

    ''' <summary>
    ''' Projections of measured elements into a plane, for one CSV feature. With IsAusgabe the
    ''' projection is the feature's result and takes the CSV feature name.
    ''' </summary>
    Public Class oProjektion
        Public Property CSVFeature As ClsCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
            CSVFeature = curCSVFeature
        End Sub

        ''' <summary>Projects each point into the plane; returns the IDs of the projected points in the same order.</summary>
        Public Function PunkteInEbene(ByRef cmd As Command, sPointIDs As List(Of String), sPlaneID As String) As List(Of String)
            PunkteInEbene = New List(Of String)
            Try
                For Each sPointID As String In sPointIDs
                    PunkteInEbene.Add(SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_CMD_PROJECTPT, GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), sPointID, sPlaneID).ID)
                Next
            Catch ex As Exception
                ZeigeFehler(ex, "oProjektion", "PunkteInEbene")
            End Try
        End Function

        Public Function KreisInEbene(ByRef cmd As Command, sCircleID As String, sPlaneID As String, IsAusgabe As Boolean) As Command
            KreisInEbene = Nothing
            Try
                KreisInEbene = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_FEAT_CALC_CIRCLE_PROJTD, KonstruktionsID(CSVFeature, IsAusgabe, GetID.ENUM_GETNEXTID_TYPE.CIRCLE), sCircleID, sPlaneID)
            Catch ex As Exception
                ZeigeFehler(ex, "oProjektion", "KreisInEbene")
            End Try
        End Function

        Public Function LanglochInEbene(ByRef cmd As Command, sSlotID As String, sPlaneID As String, IsAusgabe As Boolean) As Command
            LanglochInEbene = Nothing
            Try
                LanglochInEbene = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_FEAT_CALC_SLOT_PROJTD, KonstruktionsID(CSVFeature, IsAusgabe, GetID.ENUM_GETNEXTID_TYPE.SLOT), sSlotID, sPlaneID)
            Catch ex As Exception
                ZeigeFehler(ex, "oProjektion", "LanglochInEbene")
            End Try
        End Function
    End Class

    ''' <summary>Constructed points of one CSV feature.</summary>
    Public Class oConstPunkt
        Public Property CSVFeature As ClsCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
            CSVFeature = curCSVFeature
        End Sub

        ''' <summary>The point where the line pierces the plane.</summary>
        Public Function SchnittpunktLineMitEbene(ByRef cmd As Command, sLineID As String, sPlaneID As String, IsAusgabe As Boolean) As Command
            SchnittpunktLineMitEbene = Nothing
            Try
                SchnittpunktLineMitEbene = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_FEAT_CALC_PIERCEDPOINT, KonstruktionsID(CSVFeature, IsAusgabe, GetID.ENUM_GETNEXTID_TYPE.POINT), sLineID, sPlaneID)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstPunkt", "SchnittpunktLineMitEbene")
            End Try
        End Function

        ''' <summary>The point shifted by Offset (X, Y, Z in the current alignment).</summary>
        Public Function OffsetPunkt(ByRef cmd As Command, sPointID As String, Offset As Common.Math.WAI.Point, IsAusgabe As Boolean) As Command
            OffsetPunkt = Nothing
            Try
                OffsetPunkt = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_FEAT_CALC_OFFSETPOINT, KonstruktionsID(CSVFeature, IsAusgabe, GetID.ENUM_GETNEXTID_TYPE.POINT), sPointID)
                ' FIELD_Z indices 1, 2 and 3 take the X, Y and Z offset, as in Schreibe_ConstructedPoint_Offset.
                cmd.PutText(Offset.X.ToString(F), ENUM_FIELD_TYPES.FIELD_Z, 1)
                cmd.PutText(Offset.Y.ToString(F), ENUM_FIELD_TYPES.FIELD_Z, 2)
                cmd.PutText(Offset.Z.ToString(F), ENUM_FIELD_TYPES.FIELD_Z, 3)
                cmd.FeatureCommand.Evaluate()
                cmd.Compute()
                cmd.ReDraw()
            Catch ex As Exception
                ZeigeFehler(ex, "oConstPunkt", "OffsetPunkt")
            End Try
        End Function

        ''' <summary>The mid point of two points.</summary>
        Public Function SymmetriePunkt(ByRef cmd As Command, sPoint1ID As String, sPoint2ID As String, IsAusgabe As Boolean) As Command
            SymmetriePunkt = Nothing
            Try
                SymmetriePunkt = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_CMD_MODULMIDDLE, KonstruktionsID(CSVFeature, IsAusgabe, GetID.ENUM_GETNEXTID_TYPE.POINT), sPoint1ID, sPoint2ID)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstPunkt", "SymmetriePunkt")
            End Try
        End Function
    End Class

    ''' <summary>Constructed lines of one CSV feature.</summary>
    Public Class oConstLine
        Public Property CSVFeature As ClsCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
            CSVFeature = curCSVFeature
        End Sub

        ''' <summary>The best-fit line through the given points.</summary>
        Public Function BestFitLine(ByRef cmd As Command, sPointIDs As List(Of String)) As Command
            BestFitLine = Nothing
            Try
                BestFitLine = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_CMD_LINEWS, GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE), sPointIDs.ToArray)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstLine", "BestFitLine")
            End Try
        End Function

        ''' <summary>The line through the element's centre, perpendicular to the plane.</summary>
        Public Function InElementSenkrechtZuEbene(ByRef cmd As Command, sElementID As String, sPlaneID As String) As Command
            InElementSenkrechtZuEbene = Nothing
            Try
                InElementSenkrechtZuEbene = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.kPerpendicularAtPoint, GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE), sElementID, sPlaneID)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstLine", "InElementSenkrechtZuEbene")
            End Try
        End Function
    End Class

    ''' <summary>Constructed planes of one CSV feature.</summary>
    Public Class oConstPlane
        Public Property CSVFeature As ClsCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
            CSVFeature = curCSVFeature
        End Sub

        ''' <summary>The best-fit plane through the given points.</summary>
        Public Function BestFitPlane(ByRef cmd As Command, sPointIDs As List(Of String)) As Command
            BestFitPlane = Nothing
            Try
                BestFitPlane = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_CMD_PLANEWS, GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE), sPointIDs.ToArray)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstPlane", "BestFitPlane")
            End Try
        End Function

        ''' <summary>The plane through the element, parallel to the plane.</summary>
        Public Function InElementParallelZuEbene(ByRef cmd As Command, sElementID As String, sPlaneID As String) As Command
            InElementParallelZuEbene = Nothing
            Try
                InElementParallelZuEbene = SchreibeKonstruktion(cmd, CSVFeature, OBTYPE.PCD_CMD_PARALLELPLANE, GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE), sPlaneID, sElementID)
            Catch ex As Exception
                ZeigeFehler(ex, "oConstPlane", "InElementParallelZuEbene")
            End Try
        End Function
    End Class

    ''' <summary>The label writer of one CSV feature; its writers hold only the feature.</summary>
    Public Class oLabel
        Public Property CSVFeature As ClsCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
            CSVFeature = curCSVFeature
        End Sub
    End Class

End Namespace
