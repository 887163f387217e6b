' Moves a single point feature between three forms: a PCDLRN command carrying toolkit data, a
' ClsCSVFeature, and MST lines written to a CSV stream. Read_FromCommand_VWPointFeature fills
' Feature, RMeas and SliceCADPlane from the command's toolkit keys. Convert_ToCSVFeature turns
' that state into a CSV feature with MST parameter pairs, and for VWAC it also builds a separate
' plane feature. Create_FromCSVFeature goes the other way, and the CSV feature it stores is the
' one Update_VWPointFeature prefers for slice-plane data. Write_VWPointFeature inserts a new
' command and hands it to Update_VWPointFeature. Most methods catch every exception, show a
' message box and return a failure value instead of rethrowing.
Imports PCDLRN
Imports Common.PCDWrapper
Imports Common.BasisKlassen
Imports Common.SerializableCommentClasses
Imports Common.CommonEnumerations
Imports Common.ProcessThePPCommands.SharedPattern
Imports System.Runtime.CompilerServices
Imports Common.Resources

Namespace ProcessINSFile

    Partial Public Class VW_Point
        Inherits ClsVWFeatureBase
        Implements IVWFeature

#Region "Constants"
        ''' <summary>
        ''' Set only by Create_FromCSVFeature. While it is not Nothing, Update_VWPointFeature takes
        ''' the section cut plane from here and ignores the plane on its CSVFeature argument.
        ''' </summary>
        Private _CSVFeature As ClsCSVFeature
        ''' <summary>
        ''' Starts as a default instance and is replaced by the settings-taking constructors.
        ''' Create_FromCSVFeature copies it onto the replacement Feature, so the settings survive
        ''' that swap.
        ''' </summary>
        Private _CSVSettings As New oCSVSettings

        ''' <summary>
        ''' The wrapped feature. ID and WriteCase read and write straight through to it, so
        ''' replacing Feature also changes what those properties return.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Feature As ClsVWFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _RMeas As oRMEAS
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IndexInPP As Integer
        ''' <summary>
        ''' Filled from the SliceCAD_Coord and SliceCAD_Vector toolkit keys on read.
        ''' Convert_ToCSVFeature uses it as the position and normal of the generated E plane.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SliceCADPlane As Math.WAI.Plane
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SliceCADPlaneID As String
        ''' <summary>
        ''' Holds the plane CSV feature built by Convert_ToCSVFeature for VWAC points. Its property
        ''' setter mirrors the value into Feature.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SliceCADPlaneCSVFeature As ClsCSVFeature
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Keeps the default _CSVSettings instance and never assigns Feature.CSVSettings.
        ''' </summary>
        Public Sub New()
            _Feature = New ClsVWFeature
            _RMeas = New oRMEAS
            _SliceCADPlane = New Math.WAI.Plane
            _SliceCADPlaneID = String.Empty
        End Sub
        ''' <summary>
        ''' The fresh ClsVWFeature created first is discarded when VWFeature is assigned. The
        ''' settings are then set after that assignment, so they land on the caller's feature
        ''' object.
        ''' </summary>
        Public Sub New(ByVal VWFeature As ClsVWFeature,
                       ByVal CSVSettings As oCSVSettings)
            _Feature = New ClsVWFeature
            _RMeas = New oRMEAS
            _SliceCADPlane = New Math.WAI.Plane
            _SliceCADPlaneID = String.Empty
            _Feature = VWFeature
            _CSVSettings = CSVSettings
            ' This writes into the passed-in VWFeature itself, replacing whatever settings that
            ' object carried before.
            Feature.CSVSettings = CSVSettings
        End Sub
        ''' <summary>
        ''' Same as the parameterless constructor except that the given settings are stored and
        ''' pushed into the new feature.
        ''' </summary>
        Public Sub New(ByVal CSVSettings As oCSVSettings)
            _Feature = New ClsVWFeature
            _RMeas = New oRMEAS
            _SliceCADPlane = New Math.WAI.Plane
            _SliceCADPlaneID = String.Empty
            _CSVSettings = CSVSettings
            Feature.CSVSettings = CSVSettings
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Direct reference to the wrapped command, anyway used in ProcessCommandItems-Class only!
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property WrappedCmd() As ClsCommandWrapper
        Public Property IsSymmetrical As Boolean Implements IVWFeature.IsSymmetrical

        Private _Layer As String
        Public Property Layer() As String Implements IVWFeature.Layer
            Get
                Return _Layer
            End Get
            Set(ByVal value As String)
                _Layer = value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to _Feature, so after Feature is replaced the ID comes from the new object.
        ''' </summary>
        Public Property ID() As String Implements IVWFeature.ID
            Get
                Return _Feature.ID
            End Get
            Set(ByVal value As String)
                _Feature.ID = value
            End Set
        End Property

        Public Property WriteCase() As ClsVWFeature.ENUM_WRITECASE Implements IVWFeature.WriteCase
            Get
                Return _Feature.WriteCase
            End Get
            Set(ByVal value As ClsVWFeature.ENUM_WRITECASE)
                _Feature.WriteCase = value
            End Set
        End Property

        ''' <summary>
        ''' Poimti punkti
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Aprašomi visi jo parametrai.</remarks>
        Public Property Feature() As ClsVWFeature
            Get
                Return _Feature
            End Get
            Set(ByVal value As ClsVWFeature)
                _Feature = value
            End Set
        End Property

        Public Property RMeas() As oRMEAS Implements IVWFeature.RMeas
            Get
                Return _RMeas
            End Get
            Set(ByVal value As oRMEAS)
                _RMeas = value
            End Set
        End Property

        Public Property IndexInPP() As Integer Implements IVWFeature.IndexInPP
            Get
                Return _IndexInPP
            End Get
            Set(ByVal value As Integer)
                _IndexInPP = value
            End Set
        End Property

        Public Property SliceCADPlane() As Math.WAI.Plane
            Get
                Return _SliceCADPlane
            End Get
            Set(ByVal value As Math.WAI.Plane)
                _SliceCADPlane = value
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps Feature.SliceCADPlaneID in step. The constructors assign the field
        ''' directly, so they do not touch Feature.
        ''' </summary>
        Public Property SliceCADPlaneID() As String
            Get
                Return _SliceCADPlaneID
            End Get
            Set(ByVal value As String)
                _SliceCADPlaneID = value
                Feature.SliceCADPlaneID = value
            End Set
        End Property

        ''' <summary>
        ''' The setter copies the value into Feature as well, so both objects reference the same
        ''' plane feature.
        ''' </summary>
        Public Property SliceCADPlaneCSVFeature() As ClsCSVFeature
            Get
                Return _SliceCADPlaneCSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                _SliceCADPlaneCSVFeature = value
                Feature.SliceCADPlaneCSVFeature = value
            End Set
        End Property

#End Region ' Properties

#Region "Functions"


#Region "Write"


        ''' <summary>
        ''' Erzeugt die Toolkitdaten für den Punkt (Einzelpunkt) und setzt diese.
        ''' </summary>
        ''' <param name="cmd">Compiler Commando</param>
        ''' <param name="sVWMP">VWMP Kommando als String</param>
        ''' <returns>Boolean</returns>
        ''' <remarks>VWAA,VWAC,TELRILIN_AA,TELRILIN_AC.</remarks>
        Public Function Update_VWPointFeature(ByRef cmd As Command,
                                              ByVal sVWMP As String,
                                              ByRef CSVFeature As ClsCSVFeature) As Boolean
            ' Stays False unless every step up to ReDraw completes. Any exception, including a
            ' failed base write, ends in the message box and a False result.
            Dim sResults As Boolean = False

            Try
                ' The command is renamed to the feature ID before the base write, so toolkit data
                ' is attached under the feature's name.
                If Not String.Equals(cmd.ID, Feature.ID) Then
                    cmd.ID = Feature.ID
                End If

                ' A False result from the base write is turned into an exception so it goes
                ' through the same message-box path as other failures.
                If Feature.Write_VWFeature("", cmd, CSVFeature) = False Then
                    Throw New System.Exception("Can't write VWMP for " + Feature.ID)
                End If


                'VWAC erzeugt keine CAD Geometrie und es ist nicht notwendig den Schnitt mit der Geometrie zu messen
                'Deshalb setzen wir immer das Flag ShankMeaurementByOffset auf False
                Select Case sVWMP
                    Case "VWAC"
                        ' Only the exact string "VWAC" reaches this case, not "TELRILIN_AC". The key is
                        ' spelled as the toolkit stores it and must not be corrected on its own.
                        cmd.PutToolkitData(False, "ShankMeaurementByOffset")
                End Select

                'Write SliceCad Flag
                If _CSVFeature IsNot Nothing Then
                    ' Without a section cut plane no SliceCAD keys are written here, and whatever
                    ' the command already holds is left in place.
                    If _CSVFeature.SectionCutPlane IsNot Nothing Then
                        ' Write SliceCADPlane information
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.X, "SliceCAD_Coord.X")
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.Y, "SliceCAD_Coord.Y")
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.Z, "SliceCAD_Coord.Z")
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.I, "SliceCAD_Vector.X")
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.J, "SliceCAD_Vector.Y")
                        cmd.PutToolkitData(_CSVFeature.SectionCutPlane.K, "SliceCAD_Vector.Z")
                        cmd.PutToolkitData(True, "SliceCAD_Valid")

                        ' A NEW_CREATED_FEATURE write case stores False for the automation-update
                        ' flag; every other write case stores True. The flag is only written on
                        ' this stored-feature branch.
                        If WriteCase = ClsVWFeature.ENUM_WRITECASE.NEW_CREATED_FEATURE Then
                            cmd.PutToolkitData(False, "VWMP_FEATURE_AUTOMATION_UPDATE")
                        Else
                            cmd.PutToolkitData(True, "VWMP_FEATURE_AUTOMATION_UPDATE")
                        End If
                    End If
                Else
                    ' This fallback uses the argument's plane and never writes
                    ' VWMP_FEATURE_AUTOMATION_UPDATE. A Nothing CSVFeature raises here and the
                    ' method returns False.
                    If CSVFeature.SectionCutPlane IsNot Nothing Then
                        ' Write SliceCADPlane information
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.X, "SliceCAD_Coord.X")
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.Y, "SliceCAD_Coord.Y")
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.Z, "SliceCAD_Coord.Z")
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.I, "SliceCAD_Vector.X")
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.J, "SliceCAD_Vector.Y")
                        cmd.PutToolkitData(CSVFeature.SectionCutPlane.K, "SliceCAD_Vector.Z")
                        cmd.PutToolkitData(True, "SliceCAD_Valid")
                    End If
                End If

                ' The SET key is written only when the CSV feature has a parent set, so a point
                ' without one keeps its earlier SET value.
                If CSVFeature.ParentCSV_SET IsNot Nothing Then cmd.PutToolkitData(CSVFeature.ParentCSV_SET.ID, "SET")

                ' Series & dto3 update
                cmd.Compute()
                ' Drawing comes after Compute so the display shows the recomputed values.
                cmd.ReDraw()

                sResults = True
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Update_VWPointFeature", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return sResults
        End Function

        Public Function Write_VWPointUpdateReferences(ByRef cmd As Command,
                                                      ByRef CSVFeature As ClsCSVFeature) As Boolean

            ' Returns True whenever the command has a parent collection, even if CSVFeature is
            ' Nothing and no reference is visited. It returns False when there is no parent or an
            ' exception occurs.
            Dim sResults As Boolean = False

            Try

                Dim pps As PCDLRN.Commands = cmd.Parent

                If Not pps Is Nothing Then

                    If CSVFeature IsNot Nothing Then

                        For Each theRef As oRefID In Feature.PCDCommandsWithReferences

                            ' Arm assignment of the referencing command, checked in priority
                            ' order: MasterArm gives ARM1, SlaveArm gives ARM2, BothArms gives
                            ' BOTHARMS. It stays NOTDEFINED when the command is not found or has
                            ' none of these flags.
                            Dim ReferencesForCommand As New ENUM_ARMASSIGNMENT
                            ReferencesForCommand = ENUM_ARMASSIGNMENT.NOTDEFINED

                            Dim SearchedCmd As PCDLRN.Command = pps.FindByUniqueID(theRef.UID.Hi, theRef.UID.Lo)
                            If SearchedCmd IsNot Nothing Then
                                If SearchedCmd.MasterArm Then
                                    ReferencesForCommand = ENUM_ARMASSIGNMENT.ARM1
                                ElseIf SearchedCmd.SlaveArm Then
                                    ReferencesForCommand = ENUM_ARMASSIGNMENT.ARM2
                                ElseIf SearchedCmd.BothArms Then
                                    ReferencesForCommand = ENUM_ARMASSIGNMENT.BOTHARMS
                                End If
                            End If

                            ' The reference expression written back into referencing commands. For
                            ' ID "P1" it becomes "P1.ITEM[P1]".
                            Dim sRefMst As String = ID & ".ITEM[" & ID & "]"

                            ' A lost reference only produces debug output; the loop goes on with
                            ' the next reference.
                            If SearchedCmd Is Nothing Then System.Diagnostics.Debug.WriteLine("Reference lost")

                            If Not SearchedCmd Is Nothing Then

                                Select Case SearchedCmd.Type

                                    ' An MST reference is not rewritten. Its quality data is
                                    ' handed to the CSV feature, and then the MST and the commands
                                    ' following it are removed.
                                    Case OBTYPE.obMST

                                        ' Steps the found command to its predecessor, so the
                                        ' quality-criterion call receives the command before the
                                        ' MST, not the MST itself.
                                        SearchedCmd.Prev()
                                        CSVFeature.Schreibe_QualitätsKriteriumFürCSVFeature(SearchedCmd, ReferencesForCommand, theRef.CmdID)


                                        ' Now delete all SFRV until RUEC
                                        Do
                                            ' Each pass re-finds the MST by unique ID and steps
                                            ' one command forward to remove it, because removal
                                            ' invalidates the previous cursor. Example: MST, SFRV,
                                            ' SFRV, RUEC takes three passes, removing SFRV, SFRV,
                                            ' then RUEC. The loop ends only by removing an obRUEC,
                                            ' so one must follow the MST.
                                            SearchedCmd = pps.FindByUniqueID(theRef.UID.Hi, theRef.UID.Lo)
                                            SearchedCmd.Next()
                                            If SearchedCmd.Type = OBTYPE.obRUEC Then
                                                SearchedCmd.Remove()
                                                Exit Do
                                            End If
                                            SearchedCmd.Remove()
                                        Loop

                                        ' After its trailing commands are gone, the MST itself is
                                        ' found again and removed.
                                        SearchedCmd = pps.FindByUniqueID(theRef.UID.Hi, theRef.UID.Lo)
                                        SearchedCmd.Remove()

                                    ' For any other command type, the field at theRef.FieldType
                                    ' and theRef.Index gets both its text and its expression
                                    ' pointed at this point's ID.
                                    Case Else


                                        ' To be sure the reference is correct
                                        SearchedCmd.PutText(sRefMst, theRef.FieldType, theRef.Index)
                                        SearchedCmd.SetExpression(sRefMst, theRef.FieldType, theRef.Index)

                                End Select

                            End If
                        Next
                    End If

                    sResults = True

                End If


            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "VW_Point - Write_VWPointUpdateReferences()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return sResults
        End Function

        ''' <summary>
        ''' Writes VWPoint feature to the cmd object
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="sVWMP"></param>
        ''' <param name="CSVFeature">If CSVFeature is nothing, then this function will create new CSVFeature object</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Write_VWPointFeature(ByRef cmd As PCDLRN.Command,
                                             ByVal sVWMP As String,
                                             Optional ByRef CSVFeature As ClsCSVFeature = Nothing) As Boolean

            ' Returns True only when a command was inserted and Update_VWPointFeature succeeded. A
            ' missing parent or a failed insertion returns False without a message.
            Dim sResults As Boolean = False

            Try

                'Make some initialization in case of missing parameter

                If CSVFeature Is Nothing Then
                    ' CSVFeature is ByRef, so the new change-flagged object created here is handed
                    ' back to the caller.
                    CSVFeature = New ClsCSVFeature
                    CSVFeature.SetIsChangeStatus()
                End If

                Dim sMP = String.Empty
                ' Maps both spellings to the base code for the VWMP key. Any other value leaves
                ' sMP empty, so VWMP receives only the postfix. Update_VWPointFeature still
                ' receives the original sVWMP.
                Select Case sVWMP
                    Case "VWAA", "TELRILIN_AA"
                        sMP = "VWAA"
                    Case "VWAC", "TELRILIN_AC"
                        sMP = "VWAC"
                End Select
                'Create VWMP 
                Dim pps = cmd.Parent

                'check parent is pps
                If Not pps Is Nothing Then
                    'insert the command after located on insert position
                    cmd = pps.AddByCreationGuid(Module_GlobalDeclarations.m_sCreationGUID, True)
                    ' cmd is ByRef and now refers to the newly inserted command, not the one
                    ' passed in, so the caller ends up holding the new command.
                    If cmd Is Nothing Then
                        sResults = False
                    Else

                        ' Insert VWAA/VWAC and post fix
                        cmd.PutToolkitData(sMP & CSVFeature.XMLPostFix, "VWMP")
                        ' The VWMP key is written before the update, so the update and its Compute
                        ' run on a command that already carries its type.
                        If Update_VWPointFeature(cmd, sVWMP, CSVFeature) Then
                            sResults = True
                        End If
                    End If


                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Write_VWPointFeature", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return sResults

        End Function

        ''' <summary>
        ''' Writes the VWAA / TELRILIN_AA - Block into the csv file
        ''' </summary>
        ''' <param name="locCSVWriter"></param>
        ''' <param name="VWAA"></param>
        ''' <param name="iTG"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As IO.StreamWriter,
                                                VWAA As VW_Point,
                                                ByRef iTG As Integer,
                                                ByRef iMST As Integer,
                                                CSVSettings As oCSVSettings) As Boolean

            ' Builds the MST line for one point and delegates the actual CSV writing to
            ' ClsVWFeature.Write_ToCSVFile, passing iTG through by reference.
            Dim sResults As Boolean = False

            Try
                ' The AA probing offset is fixed to "0.000" for this overload, whatever value the
                ' feature holds.
                Dim TELRILIN_DefaultParams As New oAllDefaults_TELRILIN
                TELRILIN_DefaultParams.AA.TELRILIN_OFFSET_PROBING_PT_AA = "0.000"

                ' Characters three and four of MP select the branch, e.g. "VWAA" gives "AA" and
                ' "VWAC" gives "AC". An MP shorter than four characters throws, and the method
                ' returns False with iMST unchanged. Any other pair leaves MSTString empty, and
                ' the empty string is still passed on.
                Dim Art As String = VWAA.MP.Substring(2, 2)
                Dim Sigma As String = String.Empty
                Dim Param As AA
                Dim MSTString = ""

                Select Case Art
                    Case "AA"
                        Sigma = "TELRILIN_AA"
                        Param = TELRILIN_DefaultParams.AA
                        ' The number after the MST name matches the count of values that follow
                        ' it. Example with iMST = 7:
                        ' "MST,MST7,3,TELRILIN_AA,TELRILIN_OFFSET_PROBING_PT_AA,0.000". Adding
                        ' TELRILIN_MEASURE_REF and its value makes it 5.
                        MSTString = "MST,MST" &
                            iMST.ToString &
                            ",3," &
                            Sigma &
                            ",TELRILIN_OFFSET_PROBING_PT_AA," & Param.TELRILIN_OFFSET_PROBING_PT_AA

                        ' Write coodinates for a versatile point
                        If Not VWAA.RMeas Is Nothing Then
                            ' IDExport is filled by Convert_ToCSVFeature, so the
                            ' TELRILIN_MEASURE_REF pair appears only if that conversion ran first.
                            If Not String.IsNullOrEmpty(VWAA.RMeas.IDExport) Then
                                MSTString = "MST,MST" &
                                                iMST.ToString &
                                                ",5," &
                                                Sigma &
                                                ",TELRILIN_OFFSET_PROBING_PT_AA," & Param.TELRILIN_OFFSET_PROBING_PT_AA &
                                                ",TELRILIN_MEASURE_REF," & VWAA.RMeas.IDExport

                            End If
                        End If

                    Case "AC"
                        Sigma = "TELRILIN_AC"
                        ' Example with iMST = 7: "MST,MST7,1,TELRILIN_AC". With IDExport "R1" the
                        ' line becomes "MST,MST7,3,TELRILIN_AC,TELRILIN_MEASURE_REF,R1".
                        MSTString = "MST,MST" &
                            iMST.ToString &
                            ",1," &
                            "TELRILIN_AC"

                        If Not VWAA.RMeas Is Nothing Then
                            If Not String.IsNullOrEmpty(VWAA.RMeas.IDExport) Then
                                MSTString = "MST,MST" &
                                            iMST.ToString &
                                            ",3," &
                                            "TELRILIN_AC,TELRILIN_MEASURE_REF," & VWAA.RMeas.IDExport

                            End If
                        End If
                End Select

                iMST = iMST + 1
                sResults = ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWAA.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, MSTString, Nothing)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "VW_Point - Write_ToCSVFile()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return sResults
        End Function

        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter,
                 ByVal TELRILIN_DefaultParams As oAllDefaults_TELRILIN,
                 VWAA As VW_Point,
                 ByRef iTG As Integer,
                 ByRef iMST As Integer,
                 CSVSettings As oCSVSettings) As Boolean

            ' Unlike the overload above, this one takes caller-supplied defaults and picks the
            ' type from the feature ID, not from MP. It also reads the measure reference from
            ' Feature.RMeas, not from this object's RMeas.
            Dim sResults As Boolean = False

            Try
                'TELRILIN Art ermitteln
                Dim Art As String = VWAA.Feature.ID.Substring(12, 2)
                Dim Sigma As String = String.Empty
                Dim Param As AA

                Select Case Art
                    Case "AA"
                        Sigma = "TELRILIN_AA"
                        Param = TELRILIN_DefaultParams.AA
                End Select

                'letzten Parameter 
                Dim MSTString = "MST,MST" &
                    iMST.ToString &
                    ",3," &
                    Sigma &
                    ",TELRILIN_OFFSET_PROBING_PT_AA," & Param.TELRILIN_OFFSET_PROBING_PT_AA

                ' Write coodinates for a versatile point
                If Not VWAA.Feature.RMeas Is Nothing Then
                    ' The pair count rises from 3 to 5 only when Feature.RMeas carries a non-empty
                    ' IDExport.
                    If Not String.IsNullOrEmpty(VWAA.Feature.RMeas.IDExport) Then
                        MSTString = "MST,MST" &
                                        iMST.ToString &
                                        ",5," &
                                       Sigma &
                                        ",TELRILIN_OFFSET_PROBING_PT_AA," & Param.TELRILIN_OFFSET_PROBING_PT_AA &
                                       ",TELRILIN_MEASURE_REF," & VWAA.Feature.RMeas.IDExport
                    End If
                End If

                ' Advanced before writing, as in the other overload, so the caller's counter moves
                ' on each call that gets this far.
                iMST = iMST + 1

                sResults = ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWAA.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, MSTString, Nothing)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "VW_Point - Write_ToCSVFile()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return sResults
        End Function


#End Region

#Region "Read"


        ''' <summary>
        ''' Reads the the AC RPS comment from the punktfeature
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadTheRPSComment(ByVal cmd As PCDLRN.Command) As String
            ' Returns the first of T1, T2 and T3 that contains "RPS_" in any letter case, keeping
            ' its original casing. It returns an empty string when none matches.
            Dim sSubName As String = $"{NameOf(VW_Point)} - {NameOf(ReadTheRPSComment)}"
            Dim RPS_Name As String = String.Empty

            Try
                ' Re-reading replaces Feature, so the T fields checked below come from the
                ' command. If the read fails it shows its own message and returns False; that
                ' result is ignored, and the checks run on whatever Feature then holds.
                Read_FromCommand_VWPointFeature(cmd)
                ' Exit Try skips the remaining fields, so T1 wins over T2 and T2 over T3 when more
                ' than one matches.
                If Not String.IsNullOrEmpty(Feature.T1) AndAlso Feature.T1.ToUpper.Contains("RPS_") Then
                    RPS_Name = Feature.T1
                    Exit Try
                End If

                If Not String.IsNullOrEmpty(Feature.T2) AndAlso Feature.T2.ToUpper.Contains("RPS_") Then
                    RPS_Name = Feature.T2
                    Exit Try
                End If

                If Not String.IsNullOrEmpty(Feature.T3) AndAlso Feature.T3.ToUpper.Contains("RPS_") Then
                    RPS_Name = Feature.T3
                    Exit Try
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, sSubName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
            Return RPS_Name
        End Function

        ''' <summary>
        ''' Read Vectorpair feature to given feature
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks>VWAC, TELRILIN_AC</remarks>
        Public Function Read_FromCommand_VWPointFeature(ByVal cmd As Command) As Boolean

            ' Rebuilds this object's state from the command's toolkit data. It returns True only
            ' when every read succeeds.
            Dim sResults As Boolean = False

            Try

                ' The wrapper is kept here because Convert_ToCSVFeature copies it onto the CSV
                ' feature it creates.
                WrappedCmd = New ClsCommandWrapper(cmd, Nothing)

                'Zuerst read Grundwerte
                Feature = ClsVWFeature.Read_VWFeature("", cmd, Me)

                ' Feature has just been replaced, and ID writes through to it, so this assignment
                ' must come after the Read_VWFeature call.
                ID = cmd.ID
                ' MP decides the branch in Convert_ToCSVFeature and the substring test in
                ' Write_ToCSVFile.
                MP = cmd.GetToolkitData("VWMP")
                SetID = cmd.GetToolkitData("Set")

                'CAD part
                RMeas.ID = cmd.GetToolkitData("RELATIVEMEASUREFEATURE")
                ' The per-axis reference IDs are only consumed for RMEAS_MULTI in
                ' Convert_ToCSVFeature; RMEAS_SINGLE uses ID.
                RMeas.IDX = cmd.GetToolkitData("RELATIVEMEASUREFEATUREX")
                RMeas.IDY = cmd.GetToolkitData("RELATIVEMEASUREFEATUREY")
                RMeas.IDZ = cmd.GetToolkitData("RELATIVEMEASUREFEATUREZ")
                ' The toolkit value is converted straight to the enum, so a stored value that
                ' cannot be converted raises and the read returns False.
                RMeas.Type = CType(cmd.GetToolkitData("RMEASTYPE"), oRMEAS.RMEAS_TYPE)
                '--------------
                ' Slice CADPlane information
                '--------------
                SliceCADPlane.X = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Coord.X"))
                SliceCADPlane.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Coord.Y"))
                SliceCADPlane.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Coord.Z"))
                SliceCADPlane.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Vector.X"))
                SliceCADPlane.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Vector.Y"))
                SliceCADPlane.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SliceCAD_Vector.Z"))

                ' Copies the reference fields one by one into the new Feature's RMeas so both hold
                ' the same IDs. IDExport is not copied.
                Feature.RMeas.ID = Me.RMeas.ID
                Feature.RMeas.IDX = Me.RMeas.IDX
                Feature.RMeas.IDY = Me.RMeas.IDY
                Feature.RMeas.IDZ = Me.RMeas.IDZ
                Feature.RMeas.Type = Me.RMeas.Type

                sResults = True
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Read_FromCommand_VWPointFeature", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
            Return sResults
        End Function

#End Region

#Region "CSVFeature"


        ''' <summary>
        ''' Converts VWFeature Koordinates to WerkzeugKoordinaten for CSV file
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Convert_ToCSVFeature(ByVal Parent As Object,
                                             Optional ByRef _PlaneCnt As Integer = -1) As ClsCSVFeature Implements IVWFeature.Convert_ToCSVFeature

            ' On an exception it shows a message and returns what was built so far. That is
            ' Nothing if the base conversion failed, or a partly filled feature otherwise.
            Dim VWMPFeatureVector As ClsCSVFeature = Nothing

            Try

                VWMPFeatureVector = Feature.Convert_ToCSVFeature(Parent)
                ' Keeps the link from the CSV feature back to the command read in
                ' Read_FromCommand_VWPointFeature.
                VWMPFeatureVector.WrappedCmd = WrappedCmd

                ' Collects the TELRILIN parameter pairs; they are attached as the feature's MST
                ' near the end of this method.
                Dim parmst As New oCSV_MST

                'keine CADDaten
                'darum nur TELRILIN
                Select Case MP
                    Case "VWAA"
                        ' The "{0,6:0.000}" format gives three decimals right-aligned in six
                        ' characters, e.g. 1.5 becomes " 1.500" and 12.345 stays "12.345".
                        parmst.ParamPairs.Add(
                            New oParamPair("TELRILIN_OFFSET_PROBING_PT_AA",
                                           String.Format("{0,6:0.000}", Feature.Distance)))
                    Case "VWAC"
                        '******************************************
                        'Petitionsfall c) VW Punkt mit Kantenvektor, RPS AC Plane, Projektion AA Korrektur
                        'keine Kantenvektorberechnung !!!
                        'Wir benötigen die AC RPS - Ebene 
                        'mittelpunkt der Voll-Diagonale des Pockets
                        'Import der zugehörenden Nest - Ebene
                        '******************************************
                        If _PlaneCnt <> -1 Then
                            ' The plane is built only when the caller passes a counter (anything
                            ' other than -1) and the ID matches PatternVWMP.
                            Dim regex As New Text.RegularExpressions.Regex(RegexPattern.PatternVWMP)
                            Dim PPID As String = Me.ID
                            If regex.Matches(Me.ID).Count > 0 Then
                                'E-Plane 
                                _PlaneCnt += 1
                                'Format auf 4 Stellen auffüllen
                                PPID = Me.ID.Substring(1, 4)
                                ' _PlaneCnt is ByRef and is incremented before use, so a caller
                                ' starting at 0 gets 1 for its first plane and sees the new count
                                ' afterwards.
                                Dim Plane As New ClsCSVFeature
                                ' Example: ID "P1234X" with counter 1 gives "E" & "1234" & "0001"
                                ' & "_____" = "E12340001_____". The counter is zero-padded to four
                                ' digits.
                                Plane.CSVFeatureName = "E" & PPID & _PlaneCnt.ToString.PadLeft(4, "0"c) & "_____"
                                '----------------------------------------
                                'Plane Parameters
                                '---------------------------------------
                                Plane.X = SliceCADPlane.X.ToString("F3")
                                Plane.Y = SliceCADPlane.Y.ToString("F3")
                                Plane.Z = SliceCADPlane.Z.ToString("F3")
                                ' Coordinates use three decimals and direction components seven,
                                ' e.g. 0.70710678 becomes "0.7071068".
                                Plane.I = SliceCADPlane.I.ToString("F7")
                                Plane.J = SliceCADPlane.J.ToString("F7")
                                Plane.K = SliceCADPlane.K.ToString("F7")
                                Plane.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_plane_feature
                                Plane.Thick = String.Empty
                                ' The plane's layer follows the point's symmetry: "1" when
                                ' symmetrical, "0" otherwise.
                                If Me.Symmetrical Then
                                    Plane.Layer = "1"
                                Else
                                    Plane.Layer = "0"
                                End If
                                ' Going through the property also stores the plane on Feature.
                                SliceCADPlaneCSVFeature = Plane
                                'E-Plane End
                            End If
                        End If
                End Select

                ' The parent set takes the ID read from the command's "Set" toolkit key.
                VWMPFeatureVector.ParentCSV_SET.ID = SetID

                ' RMEAS_SINGLE exports ID. RMEAS_MULTI exports the last non-empty of IDX, IDY and
                ' IDZ, e.g. IDX "A" with IDZ "C" gives "C". Other types keep any earlier IDExport.
                If RMeas.Type = oRMEAS.RMEAS_TYPE.RMEAS_SINGLE Then

                    RMeas.IDExport = RMeas.ID
                ElseIf RMeas.Type = oRMEAS.RMEAS_TYPE.RMEAS_MULTI Then
                    If Not String.IsNullOrEmpty(RMeas.IDX) Then RMeas.IDExport = RMeas.IDX
                    If Not String.IsNullOrEmpty(RMeas.IDY) Then RMeas.IDExport = RMeas.IDY
                    If Not String.IsNullOrEmpty(RMeas.IDZ) Then RMeas.IDExport = RMeas.IDZ

                End If

                If Not String.IsNullOrEmpty(RMeas.IDExport) Then
                    ' A reference such as "X.ITEM[REF1]" splits into "X.ITEM", "REF1" and "", so
                    ' the bracketed name is exported. A value without brackets splits into one
                    ' part and is kept whole.
                    Dim foundIDArr = RMeas.IDExport.Split("["c, "]"c)
                    If foundIDArr.Length = 3 Then RMeas.IDExport = foundIDArr(1)
                    parmst.ParamPairs.Add(
                        New oParamPair("TELRILIN_MEASURE_REF",
                                       RMeas.IDExport))
                End If

                ' The MST pairs are attached only after every branch above has added its pairs.
                VWMPFeatureVector.MST = parmst
                VWMPFeatureVector.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, NameOf(Convert_ToCSVFeature), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return VWMPFeatureVector
        End Function

        ''' <summary>
        ''' Überträgt die Daten von CSVFeature auf Feature, 
        ''' Danach ist die Koordinatenkorrektur und Erzeigung der Vectoren
        ''' Feature.Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature)
        ''' </summary>
        ''' <param name="CSVFeature">CSVFeature</param>
        ''' <returns>ClsVWFeature Feature</returns>
        ''' <remarks></remarks>
        Public Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature Implements IVWFeature.Create_FromCSVFeature

            ' Stored so that a later Update_VWPointFeature takes its section cut plane from this
            ' CSV feature. It has no handler, so exceptions reach the caller.
            _CSVFeature = CSVFeature
            ' Feature is replaced by the result of the conversion; a result that is not a
            ' ClsVWFeature becomes Nothing through TryCast.
            Feature = TryCast(Feature.Create_FromCSVFeature(CSVFeature), ClsVWFeature)
            'Wir müssen hier neu die CSVSettings übernehmen.
            Feature.CSVSettings = _CSVSettings

            ' Returns this instance as the interface type, now holding the replaced Feature and
            ' its restored settings.
            Return Me
        End Function

#End Region

#End Region ' Functions

#Region "Overrides"
        ''' <summary>
        ''' Shows the feature ID, which comes from the wrapped Feature.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ID
        End Function
#End Region
    End Class


End Namespace
