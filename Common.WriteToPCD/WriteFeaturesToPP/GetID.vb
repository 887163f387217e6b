Imports PCDLRN

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Hands out unused command IDs of the form side &amp; prefix &amp; number (e.g. "LPZ5"). The
    ''' prefixes and the last numbers handed out per kind and side are kept in My.Settings.
    ''' </summary>
    Partial Public Module GetID

        ''' <summary>
        ''' Selects which prefix and which pair of counters GetNextID uses.
        ''' </summary>
        Public Enum ENUM_GETNEXTID_TYPE
            AUSRICHTUNG
            PLANE
            SPHERE
            LINE
            SLOT
            POINT
            GENERICFEATURE
            CIRCLE
            CYLINDER
            CONE
        End Enum

        ''' <summary>
        ''' Next free ID of that kind in the feature's part program; the side is "L" for dY &lt;= 0,
        ''' else "R". Returns an empty string after a message on any error.
        ''' </summary>
        Public Function GetNextID(curCSVFeature As ClsCSVFeature, GetNextIdType As ENUM_GETNEXTID_TYPE) As String
            GetNextID = String.Empty
            Try
                Dim bLeft As Boolean = curCSVFeature.dY <= 0
                Dim sLR As String = If(bLeft, "L", "R")
                Dim Cmds As Commands = curCSVFeature.Cmds
                With My.Settings
                    Select Case GetNextIdType
                        Case ENUM_GETNEXTID_TYPE.AUSRICHTUNG
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstAlignmentID, .CounterAlignment_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstAlignmentID, .CounterAlignment_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.PLANE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstPlaneID, .CounterPlane_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstPlaneID, .CounterPlane_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.SPHERE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstSphereID, .CounterSphere_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstSphereID, .CounterSphere_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.LINE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstLineID, .CounterLine_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstLineID, .CounterLine_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.SLOT
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstSlotID, .CounterSlot_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstSlotID, .CounterSlot_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.POINT
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstPointID, .CounterPoint_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstPointID, .CounterPoint_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.GENERICFEATURE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstGenericFeatID, .CounterGenericFeat_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstGenericFeatID, .CounterGenericFeat_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.CIRCLE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstMeasCircleID, .CounterMeasCircle_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstMeasCircleID, .CounterMeasCircle_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.CYLINDER
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstCylinderID, .CounterCylinder_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstCylinderID, .CounterCylinder_R, Cmds)
                        Case ENUM_GETNEXTID_TYPE.CONE
                            If bLeft Then Return Get_NextAvailable_IDInPartProgram(sLR, .ConstConeID, .CounterCone_L, Cmds)
                            Return Get_NextAvailable_IDInPartProgram(sLR, .ConstConeID, .CounterCone_R, Cmds)
                    End Select
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "GetNextID")
            End Try
        End Function

        ''' <summary>
        ''' Advances iCounterID and counts on while Cmds already holds a command with the ID
        ''' sLR &amp; sConstCmdID &amp; iCounterID; the counter ends on the number returned.
        ''' </summary>
        Public Function Get_NextAvailable_IDInPartProgram(sLR As String, sConstCmdID As String, ByRef iCounterID As Integer, Cmds As Commands) As String
            Get_NextAvailable_IDInPartProgram = String.Empty
            Try
                If Cmds Is Nothing Then Throw New Exception("Cmds Is Nothing")
                iCounterID += 1
                Do While Cmds.Item(sLR & sConstCmdID & CStr(iCounterID)) IsNot Nothing
                    iCounterID += 1
                Loop
                Get_NextAvailable_IDInPartProgram = sLR & sConstCmdID & CStr(iCounterID)
            Catch ex As Exception
                GenericExeptionMessage(ex, "Get_NextAvailable_IDInPartProgram")
            End Try
        End Function

        ''' <summary>
        ''' ID of the alignment in force at the insertion point of the feature's part program.
        ''' </summary>
        Public Function GetCurrentAlignmentID(curCSVFeature As ClsCSVFeature) As String
            GetCurrentAlignmentID = String.Empty
            Try
                GetCurrentAlignmentID = curCSVFeature.Cmds.CurrentAlignment.ID
            Catch ex As Exception
                GenericExeptionMessage(ex, "GetCurrentAlignmentID")
            End Try
        End Function

    End Module
End Namespace
