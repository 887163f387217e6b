Imports PCDLRN
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports Common.PCDWrapper

Namespace ProcessINSFile

    ''' <summary>
    ''' Base for the command writers. It holds the imported feature, the ID generator built from it
    ''' and the arm last switched to, all per instance.
    ''' </summary>
    <Serializable()> _
    Public Class ClsSchreibeBaseClass
        Implements ComponentModel.INotifyPropertyChanged

#Region "combined Member"
        ''' <summary>
        ''' Überträgt die importierten Felder aus dem Kopierfeature
        ''' </summary>
        ''' <remarks></remarks>
        Private _CSVFeature As ClsCSVFeature
        ''' <summary>
        ''' Gibt den nächsten Migrationskonformen Textbaustein zurück
        ''' </summary>
        ''' <remarks></remarks>
        Private _GetNextID As ClsGetNextID
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Parameterloser Konstruktor für die Serialisierung
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The parameterless constructor leaves CSVFeature and GetNextID as Nothing, so the insert
        ''' methods need this overload. If creating ClsGetNextID throws, the error is shown and
        ''' GetNextID stays Nothing.
        ''' </summary>
        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
            MyBase.New()

            Try

                Me._CSVFeature = _CSVFeature
                _GetNextID = New ClsGetNextID(Me.CSVFeature)

            Catch ex As Exception
                'Errorhandler
                Dim ProcedureName As String
                ProcedureName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeBaseClass", "Sub New()")
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Sub
#End Region

#Region "public property"

        Public ReadOnly Property CSVFeature() As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
        End Property

        Public ReadOnly Property GetNextID() As ClsGetNextID
            Get
                Return _GetNextID
            End Get
        End Property
#End Region

#Region "public methods"

        ''' <summary>
        ''' Holds the last ArmAssignment seen by ArmZuweisen. CurrentArm is switched only when a new
        ''' assignment differs from it.
        ''' </summary>
        Private i_ActArm As Integer = -1
        ''' <summary>
        ''' Set once ARM2 has switched on master/slave mode. Nothing in this class resets it.
        ''' </summary>
        Private IsMultipleArm As Boolean = False


        ''' <summary>
        ''' Schreibt je nach Einstellungen einmalig den ARM oder jeden Befehl einzeln
        ''' </summary>
        ''' <param name="curCmd"></param>
        ''' <remarks></remarks>
        Public Function ArmZuweisen(ByRef curCmd As PCDLRN.Command, Optional ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED) As ENUM_ARMASSIGNMENT

            ' Returns the feature's arm when the import setting is on. Returns the program's
            ' current arm when NOTDEFINED was passed and CurrentArm is 1 or 2. Otherwise it
            ' returns NOTDEFINED, even when a passed arm was written.
            Dim eArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED

            Try

                Dim prog As PCDLRN.PartProgram
                prog = curCmd.Parent.Parent

                'Get the ARM assignment and save it 
                If CSVFeature.CSVSettings.IsAssignArmEnvironmentDuringImport Then
                    ' With this setting on, the caller's argument is replaced by the feature's
                    ' arm.
                    ArmAssignment = CSVFeature.ArmAssignment
                    eArmAssignment = ArmAssignment

                Else


                    '# # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # # 
                    'multiplearmselection

                    'Dieser Teil wurde am 15.01.2013 hauptsächlich für einen Kunden eingebaut, der in einem Parameterlauf unterschiedliche Arme
                    'benötigt. Da jeder Befehl in einem eigenen Bereich bleiben muss, achtet diese Funktion darauf, dass nur geändert wird, wenn
                    'eine Auswahl in multiplearmselection getroffen worden ist
                    'arm schreiben

                    'Wenn vorher kein Arm zugewiesen wurde, dann wird gar kein Arm geschrieben
                    'Ausnahme: multiplearmselection
                    If ArmAssignment = ENUM_ARMASSIGNMENT.NOTDEFINED Then

                        'multiplearmselection
                        Select Case prog.CurrentArm
                            ' Exit Try skips the bookkeeping and the ReDraw below.
                            Case 1
                                curCmd.SetMasterArm()
                                eArmAssignment = ENUM_ARMASSIGNMENT.ARM1
                                Exit Try
                            Case 2
                                curCmd.SetSlaveArm()
                                eArmAssignment = ENUM_ARMASSIGNMENT.ARM2
                                Exit Try
                            ' Any other CurrentArm leaves NOTDEFINED. No case below matches it, so
                            ' no arm is written, but the command is still redrawn.
                            Case Else
                        End Select
                        'multiplearmselection

                    End If

                End If


                'Ermitteln des Armes
                Dim prg As PCDLRN.PartProgram = curCmd.Parent.Parent

                'Auf Multiplearm setzen
                Dim blnMultipleArmChanged As Boolean = False
                ' BOTHARMS also updates i_ActArm but never changes CurrentArm.
                If i_ActArm <> ArmAssignment Then
                    i_ActArm = ArmAssignment
                    blnMultipleArmChanged = True
                End If

                'Zuweisen des Armes
                'Werden beide Arme benötigt, dann muss der Parameterlauf auf Master- Slavebetrieb geschaltet werden
                Select Case ArmAssignment

                    Case ENUM_ARMASSIGNMENT.ARM1
                        'multiplearmselection
                        If blnMultipleArmChanged Then
                            prg.CurrentArm = 1
                        End If

                        'Arm schreiben
                        curCmd.SetMasterArm()

                    Case ENUM_ARMASSIGNMENT.ARM2

                        'Werden beide Arme benötigt, dann muss der Parameterlauf auf Master- Slavebetrieb geschaltet werden
                        If Not prog.ConnectedToSlave Then
                            ' The check keeps a later ARM2 call from toggling the mode again.
                            prog.ToggleMasterSlaveMode()

                            'Zustand festhalten
                            IsMultipleArm = True
                        End If

                        'multiplearmselection
                        If blnMultipleArmChanged Then
                            prg.CurrentArm = 2
                        End If

                        'Arm schreiben
                        curCmd.SetSlaveArm()

                    ' Changes neither CurrentArm nor master/slave mode.
                    Case ENUM_ARMASSIGNMENT.BOTHARMS
                        curCmd.SetBothArms()

                End Select

                curCmd.ReDraw()


            Catch ex As Exception
                'Errorhandler
                Dim ProcedureName As String
                ProcedureName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeBaseClass", "ArmZuweisen")
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            'ArmAssignment Rückgabe des Arm für die Prozesse Pendelhub und Mehrfache Arme
            Return eArmAssignment

        End Function


        'Ermittelt aus einem Kommando welchen Arm es über seine Konfiguration besitzt
        Public Function ReadArmAssignmentFromCommand(cmd As PCDLRN.Command) As ENUM_ARMASSIGNMENT

            Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeBaseClass", "ReadArmAssignmentFromCommand")

            'Rückgabe bei Fehler
            ReadArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.ARM1

            ' The flags are checked master, slave, both, so the first one set wins. With no flag
            ' set, or on an exception, the result is ARM1.
            Try

                If cmd.MasterArm Then
                    ReadArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.ARM1
                    Exit Function

                ElseIf cmd.SlaveArm Then
                    ReadArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.ARM2
                    Exit Function

                ElseIf cmd.BothArms Then
                    ReadArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.BOTHARMS

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Function

#End Region

#Region "Interface"

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

    End Class
End Namespace
