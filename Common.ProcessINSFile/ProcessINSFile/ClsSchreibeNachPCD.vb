' Bundles the writers PrehitRetract, Struktur, Taster, Move, Feature, Workplane and Gruppe, all
' built around one ClsCSVFeature, and exposes two WPF relay commands. Each command's CanExecute
' finds the active part program through the application resource AppPcd and stores its Commands in
' Cmds, and the matching Execute then works on that stored list. One command removes everything
' between the temporary structure labels. The other writes a temporary structure label and a
' nominal feature at the current command, but only while the feature's group label is absent from
' the program.
Imports BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper.nRelayCommand
Imports System.Collections.ObjectModel
Imports System.Windows

Namespace ProcessINSFile

    <Serializable()>
    Public Class ClsSchreibeNachPCD

        ''' <summary>
        ''' Filled only by the CanExecute checks below and read by the Execute bodies, so Execute
        ''' relies on a CanExecute check having run against the current part program.
        ''' </summary>
        Private Cmds As PCDLRN.Commands = Nothing

        ''' <summary>
        ''' Set only by the CSV_OPR constructor; the ClsCSVFeature constructor leaves it Nothing.
        ''' </summary>
        Private _Opr As CSV_OPR

        ''' <summary>
        ''' Each writer below is given this same reference when built from a feature.
        ''' </summary>
        Private _CSVFeature As ClsCSVFeature
        Private _PrehitRetract As clsSchreibePrehitRetract
        Private _Struktur As ClsSchreibeStruktur
        Private _Taster As ClsSchreibeTaster
        Private _Move As ClsSchreibeMove
        Private _Feature As ClsSchreibeFeature
        Private _Workplane As ClsSchreibeWorkplane
        Private _Gruppe As ClsSchreibeGruppe
        Private _Ausrichtung As ClsSchreibeAusrichtung


        ''' <summary>
        ''' Leaves every writer and Cmds as Nothing; both relay commands then stay disabled because
        ''' their checks need Struktur.
        ''' </summary>
        Public Sub New()


        End Sub


        ''' <summary>
        ''' Builds seven writers from one feature and gives the feature a new
        ''' RecentAddedCommandsList, replacing any list it already held. Ausrichtung is not created
        ''' here. An exception is only shown, and the writers built before it stay in place.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature)
            Try
                Me.CSVFeature = _CSVFeature

                Me.PrehitRetract = New clsSchreibePrehitRetract(Me.CSVFeature)
                Me.Struktur = New ClsSchreibeStruktur(Me.CSVFeature)
                Me.Taster = New ClsSchreibeTaster(Me.CSVFeature)
                Me.Move = New ClsSchreibeMove(Me.CSVFeature)

                Me.Feature = New ClsSchreibeFeature(Me.CSVFeature)
                Me.Workplane = New ClsSchreibeWorkplane(Me.CSVFeature)
                Me.Gruppe = New ClsSchreibeGruppe(Me.CSVFeature)

                Me.CSVFeature.RecentAddedCommandsList = New ObservableCollection(Of PCDWrapper.ClsCommandWrapper)
            Catch ex As Exception
                Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "Sub New(1)")
                MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub


        ''' <summary>
        ''' Builds only PrehitRetract, Struktur and Taster from the operation's feature, so Move,
        ''' Feature, Workplane and Gruppe stay Nothing with this constructor. CSVFeature itself is
        ''' not set, and the new RecentAddedCommandsList goes to the operation rather than to the
        ''' feature.
        ''' </summary>
        Public Sub New(_CSVOpr As CSV_OPR)
            Try
                Me.Opr = _CSVOpr

                ' If _CSVOpr is Nothing, reading its CSVFeature throws here and only the message
                ' box follows.
                Me.PrehitRetract = New clsSchreibePrehitRetract(Me.Opr.CSVFeature)
                Me.Struktur = New ClsSchreibeStruktur(Me.Opr.CSVFeature)
                Me.Taster = New ClsSchreibeTaster(Me.Opr.CSVFeature)

                Me.Opr.RecentAddedCommandsList = New ObservableCollection(Of PCDWrapper.ClsCommandWrapper)
            Catch ex As Exception
                Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "Sub New(2)")
                MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        Public Property Opr As CSV_OPR
            Get
                Return Me._Opr
            End Get
            Set(value As CSV_OPR)
                Me._Opr = value
            End Set
        End Property

        Public Property CSVFeature As ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(value As ClsCSVFeature)
                Me._CSVFeature = value
            End Set
        End Property
        Public Property PrehitRetract As clsSchreibePrehitRetract
            Get
                Return Me._PrehitRetract
            End Get
            Set(value As clsSchreibePrehitRetract)
                Me._PrehitRetract = value
            End Set
        End Property

        Public Property Struktur As ClsSchreibeStruktur
            Get
                Return Me._Struktur
            End Get
            Set(value As ClsSchreibeStruktur)
                Me._Struktur = value
            End Set
        End Property
        Public Property Taster As ClsSchreibeTaster
            Get
                Return Me._Taster
            End Get
            Set(value As ClsSchreibeTaster)
                Me._Taster = value
            End Set
        End Property
        Public Property Move As ClsSchreibeMove
            Get
                Return Me._Move
            End Get
            Set(value As ClsSchreibeMove)
                Me._Move = value
            End Set
        End Property
        Public Property Feature As ClsSchreibeFeature
            Get
                Return Me._Feature
            End Get
            Set(value As ClsSchreibeFeature)
                Me._Feature = value
            End Set
        End Property
        Public Property Workplane As ClsSchreibeWorkplane
            Get
                Return Me._Workplane
            End Get
            Set(value As ClsSchreibeWorkplane)
                Me._Workplane = value
            End Set
        End Property

        Public Property Gruppe As ClsSchreibeGruppe
            Get
                Return Me._Gruppe
            End Get
            Set(value As ClsSchreibeGruppe)
                Me._Gruppe = value
            End Set
        End Property
        ''' <summary>
        ''' Neither constructor assigns a writer here, so it stays Nothing unless set from outside.
        ''' </summary>
        Public Property Ausrichtung As ClsSchreibeAusrichtung
            Get
                Return Me._Ausrichtung
            End Get
            Set(value As ClsSchreibeAusrichtung)
                Me._Ausrichtung = value
            End Set
        End Property

        ''' <summary>
        ''' Delegates are not serialized; after deserialization this field is Nothing and the getter
        ''' below builds the command again.
        ''' </summary>
        <NonSerialized()>
        Private _Command_RemoveAllCommandsInTMPStructure As RelayCommand
        ''' <summary>
        ''' Created on first access and cached. Execute deletes the command range from the temporary
        ''' start label to the temporary end label held by Struktur. CanExecute is true only while
        ''' Struktur reports that structure present in the active program.
        ''' </summary>
        Public ReadOnly Property Command_RemoveAllCommandsInTMPStructure As RelayCommand
            Get
                If _Command_RemoveAllCommandsInTMPStructure Is Nothing Then
                    _Command_RemoveAllCommandsInTMPStructure = New RelayCommand(Sub(obj)
                                                                                    Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "Command_RemoveAllCommandsInTMPStructure")
                                                                                    Try
                                                                                        ' Uses the label commands in Struktur's
                                                                                        ' wTmpStartlabelCmd and wTmpEndlabelCmd; if either
                                                                                        ' wrapper is Nothing, the exception is shown in a
                                                                                        ' message box and nothing is removed.
                                                                                        Me.Cmds.RemoveCommandRange(Me.Struktur.wTmpStartlabelCmd.Command, Me.Struktur.wTmpEndlabelCmd.Command)

                                                                                    Catch ex As Exception
                                                                                        MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                                                    End Try

                                                                                End Sub, Function(obj)
                                                                                             ' Cmds is cleared first, so this lookup runs on each
                                                                                             ' check and both commands follow the part program
                                                                                             ' that is active now, not the one found first.
                                                                                             Me.Cmds = Nothing
                                                                                             If Me.Cmds Is Nothing Then
                                                                                                 ' The PCDLRN application is looked up as the WPF
                                                                                                 ' resource AppPcd. Without it, or without an active
                                                                                                 ' part program, Cmds stays Nothing and the command
                                                                                                 ' is disabled.
                                                                                                 Dim PcdApplication As PCDLRN.Application = TryCast(Application.Current.TryFindResource("AppPcd"), PCDLRN.Application)
                                                                                                 If PcdApplication IsNot Nothing Then
                                                                                                     Dim CurrentPartProgram As PCDLRN.PartProgram = PcdApplication.ActivePartProgram
                                                                                                     If CurrentPartProgram IsNot Nothing Then
                                                                                                         Me.Cmds = CurrentPartProgram.Commands
                                                                                                     End If
                                                                                                 End If
                                                                                             End If
                                                                                             ' Struktur is Nothing after the parameterless
                                                                                             ' constructor, which keeps the command disabled.
                                                                                             If Me.Struktur IsNot Nothing AndAlso Me.Cmds IsNot Nothing Then
                                                                                                 Return Me.Struktur.VerifyIsTMPStructurePresent(Me.Cmds)
                                                                                             Else
                                                                                                 Return False
                                                                                             End If
                                                                                         End Function)
                End If
                ' Each access returns the same instance, so all bindings share one command object.
                Return _Command_RemoveAllCommandsInTMPStructure
            End Get
        End Property

        <NonSerialized()>
        Private _Command_SchreibeNominalesElementNachPCD As RelayCommand
        ''' <summary>
        ''' Execute writes into the program at its current command. CanExecute allows this only
        ''' while no command carrying the feature's Group_Definition label exists, so the command
        ''' becomes disabled once such a label is in the program.
        ''' </summary>
        Public ReadOnly Property Command_SchreibeNominalesElementNachPCD As RelayCommand
            Get
                If _Command_SchreibeNominalesElementNachPCD Is Nothing Then
                    _Command_SchreibeNominalesElementNachPCD = New RelayCommand(Sub(obj)
                                                                                    Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "Command_SchreibeNominalesElementNachPCD")
                                                                                    Try
                                                                                        ' The temporary structure label is written first.
                                                                                        ' The current command is then read again for the
                                                                                        ' feature write, so the feature goes wherever the
                                                                                        ' label write left the current command.
                                                                                        Me.Struktur.TmpStrukturLabel(Me.Cmds.CurrentCommand)
                                                                                        ' The feature writer and the line attribute are both
                                                                                        ' reached through Struktur's feature, which is also set
                                                                                        ' when this instance was built from an operation.
                                                                                        Me.Struktur.CSVFeature.Schreibe.Feature.WriteNominalFeatureWithLineInFeatureDirection(Me.Cmds.CurrentCommand, Me.Struktur.CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD)

                                                                                        ' With a debugger attached, execution stops here
                                                                                        ' after a successful write; without one, this line
                                                                                        ' has no effect.
                                                                                        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                                                                                    Catch ex As Exception
                                                                                        MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                                                    End Try

                                                                                End Sub, Function(obj)
                                                                                             ' Same lookup as in the removal command: Cmds is
                                                                                             ' rebuilt from the active part program on each
                                                                                             ' check.
                                                                                             Me.Cmds = Nothing
                                                                                             If Me.Cmds Is Nothing Then
                                                                                                 Dim PcdApplication As PCDLRN.Application = TryCast(Application.Current.TryFindResource("AppPcd"), PCDLRN.Application)
                                                                                                 If PcdApplication IsNot Nothing Then
                                                                                                     Dim CurrentPartProgram As PCDLRN.PartProgram = PcdApplication.ActivePartProgram
                                                                                                     If CurrentPartProgram IsNot Nothing Then
                                                                                                         Me.Cmds = CurrentPartProgram.Commands
                                                                                                     End If
                                                                                                 End If
                                                                                             End If
                                                                                             If Me.Struktur IsNot Nothing AndAlso Me.Cmds IsNot Nothing Then
                                                                                                 ' Item looks the label up by name. Nothing means the
                                                                                                 ' group is not in the program yet, which enables the
                                                                                                 ' command.
                                                                                                 If Me.Cmds.Item(Me.Struktur.CSVFeature.FeatureLabel.Group_Definition) Is Nothing Then
                                                                                                     Return True
                                                                                                 Else
                                                                                                     Return False
                                                                                                 End If
                                                                                             Else
                                                                                                 Return False
                                                                                             End If
                                                                                         End Function)
                End If
                Return _Command_SchreibeNominalesElementNachPCD
            End Get
        End Property

    End Class

End Namespace
