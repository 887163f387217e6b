Imports System.Globalization
Imports System.Windows
Imports PCDLRN
Imports Common.ProcessINSFile.ProcessCSVFile

Namespace ProcessINSFile
    ''' <summary>
    ''' Hands out unused command IDs of the form side &amp; prefix &amp; number, with one pair of
    ''' left and right counters per feature kind.
    ''' </summary>
    Public Class ClsGetNextID
        ''' <summary>
        ''' Selects which prefix and which pair of counters OfType uses.
        ''' </summary>
        Enum ENUM_GETNEXTID_TYPE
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
        ''' These prefixes form the middle part of every generated ID. Changing one changes which
        ''' existing commands count as taken.
        ''' </summary>
        Const ConstAlignmentID As String = "DZ"
        Const ConstCylinderID As String = "CLY"
        Const ConstSlotID As String = "SLZ"
        Const ConstPointID As String = "PZ"
        Const ConstGenericFeatID As String = "GF"
        Const ConstMeasCircleID As String = "CZ"
        Const ConstConeID As String = "CON"
        Const ConstLineID As String = "LZ"
        Const ConstSphereID As String = "SPH"
        Const ConstPlaneID As String = "FZ"

        ''' <summary>
        ''' Supplies both dY, which picks the side, and Cmds, which is searched for taken IDs.
        ''' </summary>
        Private ReadOnly CSVFeature As ClsCSVFeature

        ''' <summary>
        ''' A Nothing feature is not rejected here. OfType then fails, shows a message and returns
        ''' an empty string.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature)

            Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                "ClsGetNextID", "Sub New()")
            Try
                CSVFeature = _CSVFeature
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the next free ID for the kind and advances that side's counter. On any failure
        ''' it shows a message and returns an empty string.
        ''' </summary>
        Public Function OfType(GetNextIdType As ENUM_GETNEXTID_TYPE) As String
            OfType = String.Empty

            Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                "ClsGetNextID", "OfType")
            Try

                Dim sConstCmdID As String = String.Empty
                Dim iCounterID As Integer = 0
                ' The side letter and the counter chosen below both use the same dY <= 0 test. If
                ' one test changed without the other, the prefix and the counter would disagree.
                Dim sLR As String = GetLRString(CSVFeature)
                Dim Cmds As Commands = CSVFeature.Cmds
                ' Checked here so a missing command list is reported before any counter is
                ' touched.
                If Cmds Is Nothing Then Throw New Exception("Cmds Is Nothing")
                Select Case GetNextIdType
                    Case ENUM_GETNEXTID_TYPE.AUSRICHTUNG
                        sConstCmdID = ConstAlignmentID
                        ' Starts from the last number handed out on this side, not from the next
                        ' one.
                        iCounterID = If(CSVFeature.dY <= 0, CounterAlignment_L, CounterAlignment_R)
                        ' Properties passed ByRef are copied in and written back after the call.
                        ' Both counters of the pair are written back, and only the one for sLR
                        ' actually changes.
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterAlignment_L, CounterAlignment_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.PLANE
                        sConstCmdID = ConstPlaneID
                        iCounterID = If(CSVFeature.dY <= 0, CounterPlane_L, CounterPlane_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterPlane_L, CounterPlane_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.SPHERE
                        sConstCmdID = ConstSphereID
                        iCounterID = If(CSVFeature.dY <= 0, CounterSphere_L, CounterSphere_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterSphere_L, CounterSphere_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.LINE
                        sConstCmdID = ConstLineID
                        iCounterID = If(CSVFeature.dY <= 0, CounterLine_L, CounterLine_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterLine_L, CounterLine_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.SLOT
                        sConstCmdID = ConstSlotID
                        iCounterID = If(CSVFeature.dY <= 0, CounterSlot_L, CounterSlot_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterSlot_L, CounterSlot_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.POINT
                        sConstCmdID = ConstPointID
                        iCounterID = If(CSVFeature.dY <= 0, CounterPoint_L, CounterPoint_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterPoint_L, CounterPoint_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.GENERICFEATURE
                        sConstCmdID = ConstGenericFeatID
                        iCounterID = If(CSVFeature.dY <= 0, CounterGenericFeat_L, CounterGenericFeat_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterGenericFeat_L, CounterGenericFeat_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.CIRCLE
                        sConstCmdID = ConstMeasCircleID
                        iCounterID = If(CSVFeature.dY <= 0, CounterCircle_L, CounterCircle_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterCircle_L, CounterCircle_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.CYLINDER
                        sConstCmdID = ConstCylinderID
                        iCounterID = If(CSVFeature.dY <= 0, CounterCylinder_L, CounterCylinder_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterCylinder_L, CounterCylinder_R, Cmds)

                    Case ENUM_GETNEXTID_TYPE.CONE
                        sConstCmdID = ConstConeID
                        iCounterID = If(CSVFeature.dY <= 0, CounterCone_L, CounterCone_R)
                        OfType = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, CounterCone_L, CounterCone_R, Cmds)


                End Select
            Catch ex As Exception
                ' OfType still holds String.Empty at this point, so callers receive an empty ID.
                MessageBox.Show(ex.Message, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Tries numbers above iCounterID until Cmds has no command with that ID. Example: counter
        ''' 3, "L", "FZ" tries LFZ4; if LFZ4 exists it returns LFZ5 and sets LeftCounter and
        ''' iCounterID to 5.
        ''' </summary>
        Public Function Get_NextAvailableCmdIDInPartProgram(sLR As String,
                                                                sConstCmdID As String,
                                                                ByRef iCounterID As Integer,
                                                                ByRef LeftCounter As Integer,
                                                                ByRef RightCounter As Integer,
                                                                Cmds As Commands) As String
            Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                "ClsGetNextID", "Get_NextAvailableCmdIDInPartProgram")
            Get_NextAvailableCmdIDInPartProgram = ""
            Try

                ' Incremented before the first try, so a counter of 0 yields number 1 and the last
                ' used number is never reissued.
                iCounterID += 1
                Get_NextAvailableCmdIDInPartProgram = sLR & sConstCmdID & iCounterID

                ' If Cmds is Nothing, the caller's iCounterID has already been advanced. The
                ' unchecked first candidate is returned after the message.
                If Cmds Is Nothing Then Throw New Exception("Cmds Is Nothing")

                ' The loop ends only when a free ID is found. Each taken ID moves the number up by
                ' one.
                While True
                    Get_NextAvailableCmdIDInPartProgram = sLR & sConstCmdID & iCounterID
                    ' Nothing from Cmds.Item is taken to mean that no command uses this ID yet.
                    If Cmds.Item(Get_NextAvailableCmdIDInPartProgram) Is Nothing Then
                        ' Only exactly "L" updates LeftCounter. Any other value, including an
                        ' empty string, updates RightCounter.
                        If String.Equals(sLR, "L") Then
                            LeftCounter = iCounterID
                        Else
                            RightCounter = iCounterID
                        End If
                        Exit While
                    End If
                    iCounterID += 1
                End While

            Catch ex As Exception
                MessageBox.Show(ex.Message, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Returns "L" when dY &lt;= 0 and "R" otherwise, or an empty string if the feature cannot
        ''' be read.
        ''' </summary>
        Private Function GetLRString(curCSVFeature As ClsCSVFeature) As String
            Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                "ClsGetNextID", "GetLRString")
            GetLRString = String.Empty
            Try
                GetLRString = String.Empty
                ' dY = 0 counts as left.
                GetLRString = If(curCSVFeature.dY <= 0, "L", "R")
            Catch ex As Exception
                MessageBox.Show(ex.Message, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Same search as Get_NextAvailableCmdIDInPartProgram, for a caller that keeps its own
        ''' counter. Only iCounterID is advanced for the caller.
        ''' </summary>
        Public Function Get_NextAvailable_IDInPartProgram(sLR As String,
                                                             sConstCmdID As String,
                                                             ByRef iCounterID As Integer,
                                                              Cmds As Commands) As String
            Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                  "ClsGetNextID", "Get_NextAvailable_IDInPartProgram")
            Get_NextAvailable_IDInPartProgram = String.Empty
            Try
                If Cmds Is Nothing Then Throw New Exception("Cmds Is Nothing")

                ' The literal zeros become temporaries for the ByRef parameters, so the left and
                ' right writes are discarded.
                Get_NextAvailable_IDInPartProgram = Get_NextAvailableCmdIDInPartProgram(sLR, sConstCmdID, iCounterID, 0, 0, Cmds)

            Catch ex As Exception
                MessageBox.Show(ex.Message, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function
#Region "Properties"
#Region "Private Feature Counters"
        ''' <summary>
        ''' Each counter holds the last number handed out for its kind and side. They start at 0 and
        ''' are public so a caller can seed them from an existing program.
        ''' </summary>
        Private _CounterAlignment_L As Integer = 0
        Public Property CounterAlignment_L() As Integer
            Get
                Return _CounterAlignment_L
            End Get
            Set(value As Integer)
                _CounterAlignment_L = value

            End Set
        End Property
        Private _CounterAlignment_R As Integer = 0
        Public Property CounterAlignment_R() As Integer
            Get
                Return _CounterAlignment_R
            End Get
            Set(value As Integer)
                _CounterAlignment_R = value

            End Set
        End Property
        Private _CounterPlane_L As Integer = 0
        Public Property CounterPlane_L() As Integer
            Get
                Return _CounterPlane_L
            End Get
            Set(value As Integer)
                _CounterPlane_L = value

            End Set
        End Property
        Private _CounterPlane_R As Integer = 0
        Public Property CounterPlane_R() As Integer
            Get
                Return _CounterPlane_R
            End Get
            Set(value As Integer)
                _CounterPlane_R = value

            End Set
        End Property
        Private _CounterSphere_L As Integer = 0
        Public Property CounterSphere_L() As Integer
            Get
                Return _CounterSphere_L
            End Get
            Set(value As Integer)
                _CounterSphere_L = value

            End Set
        End Property
        Private _CounterSphere_R As Integer = 0
        Public Property CounterSphere_R() As Integer
            Get
                Return _CounterSphere_R
            End Get
            Set(value As Integer)
                _CounterSphere_R = value

            End Set
        End Property
        Private _CounterLine_L As Integer = 0
        Public Property CounterLine_L() As Integer
            Get
                Return _CounterLine_L
            End Get
            Set(value As Integer)
                _CounterLine_L = value

            End Set
        End Property
        Private _CounterLine_R As Integer = 0
        Public Property CounterLine_R() As Integer
            Get
                Return _CounterLine_R
            End Get
            Set(value As Integer)
                _CounterLine_R = value

            End Set
        End Property
        Private _CounterSlot_L As Integer = 0
        Public Property CounterSlot_L() As Integer
            Get
                Return _CounterSlot_L
            End Get
            Set(value As Integer)
                _CounterSlot_L = value

            End Set
        End Property
        Private _CounterSlot_R As Integer = 0
        Public Property CounterSlot_R() As Integer
            Get
                Return _CounterSlot_R
            End Get
            Set(value As Integer)
                _CounterSlot_R = value

            End Set
        End Property
        Private _CounterPoint_L As Integer = 0
        Public Property CounterPoint_L() As Integer
            Get
                Return _CounterPoint_L
            End Get
            Set(value As Integer)
                _CounterPoint_L = value

            End Set
        End Property
        Private _CounterPoint_R As Integer = 0
        Public Property CounterPoint_R() As Integer
            Get
                Return _CounterPoint_R
            End Get
            Set(value As Integer)
                _CounterPoint_R = value

            End Set
        End Property
        Private _CounterGenericFeat_L As Integer = 0
        Public Property CounterGenericFeat_L() As Integer
            Get
                Return _CounterGenericFeat_L
            End Get
            Set(value As Integer)
                _CounterGenericFeat_L = value

            End Set
        End Property
        Private _CounterGenericFeat_R As Integer = 0
        Public Property CounterGenericFeat_R() As Integer
            Get
                Return _CounterGenericFeat_R
            End Get
            Set(value As Integer)
                _CounterGenericFeat_R = value

            End Set
        End Property
        Private _CounterCircle_L As Integer = 0
        Public Property CounterCircle_L() As Integer
            Get
                Return _CounterCircle_L
            End Get
            Set(value As Integer)
                _CounterCircle_L = value

            End Set
        End Property
        Private _CounterCircle_R As Integer = 0
        Public Property CounterCircle_R() As Integer
            Get
                Return _CounterCircle_R
            End Get
            Set(value As Integer)
                _CounterCircle_R = value

            End Set
        End Property
        Private _CounterCylinder_L As Integer = 0
        Public Property CounterCylinder_L() As Integer
            Get
                Return _CounterCylinder_L
            End Get
            Set(value As Integer)
                _CounterCylinder_L = value

            End Set
        End Property
        Private _CounterCylinder_R As Integer = 0
        Public Property CounterCylinder_R() As Integer
            Get
                Return _CounterCylinder_R
            End Get
            Set(value As Integer)
                _CounterCylinder_R = value

            End Set
        End Property
        Private _CounterCone_L As Integer = 0
        Public Property CounterCone_L() As Integer
            Get
                Return _CounterCone_L
            End Get
            Set(value As Integer)
                _CounterCone_L = value

            End Set
        End Property
        Private _CounterCone_R As Integer = 0
        Public Property CounterCone_R() As Integer
            Get
                Return _CounterCone_R
            End Get
            Set(value As Integer)
                _CounterCone_R = value

            End Set
        End Property
#End Region
#End Region
    End Class
End Namespace
