' Supplies the value side of the feature class: change flags, string-to-number accessors for the
' coordinate and vector fields, and helpers that ask the PCDLRN program for retract, prehit, probe
' radius and the command range of a feature. The numeric accessors parse the string fields X, Y, Z
' and the I/J/K vector sets, so ThicknessOffset, RetractMove and the level-axis lookup all need
' those strings to be numeric. GetMaximumPrehitAndRetract and RetractMove combine
' GetCurrentRetract, GetCurrentPrehit and GetCurrentTheoProbeRad, each of which asks a command to
' solve an expression at its position. The strategy-name methods fall back from the feature's own
' MST to the OPR feature's MST and then to codes derived from the name or the standard part.
' Get_MessStrategyFromStandardPart also rewrites EnumVWMP, which GetStepsForVWNorm reads. Most
' methods catch their own exceptions, show a warning box and return a default value instead of
' rethrowing.
Option Strict On
Option Explicit On
Option Infer On

Imports Common.CommonEnumerations.ENUM_EVALTYPE
Imports Common.Math.WAI
Imports System.Xml.Serialization
Imports Common.Math
Imports System.ComponentModel
Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports Common.BasisKlassen
Imports System.Windows

Imports IppDMSServiceLibraryNS
Imports IppDMSServiceLibraryNS.IppDmsNS.IPE_Geometric.IPT_Geometric
Imports System.Globalization
Imports Common.Localization
Imports IppDMSServiceLibraryNS.IppDmsNS

Namespace ProcessINSFile
  Partial Public Class ClsCSVFeature
    Implements System.ICloneable, System.ComponentModel.INotifyPropertyChanged, ICSVFeature


    ''' <summary>
    ''' Each IsChangeOn_* property here only reads or writes its backing field, and none of these
    ''' setters raises PropertyChanged, so bound views are not told about changes made through them.
    ''' </summary>
    Public Property IsChangeOn_VAR2 As Boolean
        Get
            Return _IsChangeOn_VAR2
        End Get
        Set(Value As Boolean)
            _IsChangeOn_VAR2 = Value
        End Set
    End Property

    Public Property IsChangeOn_Thick As Boolean
        Get
            Return _IsChangeOn_Thick
        End Get
        Set(Value As Boolean)
            _IsChangeOn_Thick = Value
        End Set
    End Property

    Public Property IsChangeOn_Rad As Boolean
        Get
            Return _IsChangeOn_Rad
        End Get
        Set(Value As Boolean)
            _IsChangeOn_Rad = Value
        End Set
    End Property

    Public Property IsChangeOn_RMEAS As Boolean
        Get
            Return _IsChangeOn_RMEAS
        End Get
        Set(Value As Boolean)
            _IsChangeOn_RMEAS = Value
        End Set
    End Property

    Public Property IsChangeOn_Skip As Boolean
        Get
            Return _IsChangeOn_Skip
        End Get
        Set(Value As Boolean)
            _IsChangeOn_Skip = Value
        End Set
    End Property

    Public Property IsChangeOn_InternalRMEASFeatureID As Boolean
        Get
            Return _IsChangeOn_InternalRMEASFeatureID
        End Get
        Set(Value As Boolean)
            _IsChangeOn_InternalRMEASFeatureID = Value
        End Set
    End Property

    Public Property IsChangeOn_InternalRMEASFeatureID_Reason As String
        Get
            Return _IsChangeOn_InternalRMEASFeatureID_Reason
        End Get
        Set(Value As String)
            _IsChangeOn_InternalRMEASFeatureID_Reason = Value
        End Set
    End Property

    Public Property IsChangeOn_FidesLines As Boolean
        Get
            Return _IsChangeOn_FidesLines
        End Get
        Set(Value As Boolean)
            _IsChangeOn_FidesLines = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the stored list reference itself, so Add calls made by a caller change
    ''' the list that this feature holds.
    ''' </summary>
    Public Property IsChangeOn_FidesLines_Reason As List(Of String)
        Get
            Return _IsChangeOn_FidesLines_Reason
        End Get
        Set(Value As List(Of String))
            _IsChangeOn_FidesLines_Reason = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read through Get_FeaturePCDLevelAxis, so a non-numeric I, J or K shows a
    ''' warning box each time the property is read and yields that method's default axis value.
    ''' </summary>
    Public ReadOnly Property PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE
        Get
            Return Get_FeaturePCDLevelAxis()
        End Get
    End Property


    Public Property TargetPoint As WAI.Point
        Get
            Return _TargetPoint
        End Get
        Set(Value As WAI.Point)
            _TargetPoint = Value
        End Set
    End Property


    Public Property ReportVectorSoll As Vektor3
        Get
            Return _ReportVectorSoll
        End Get
        Set(Value As Vektor3)
            _ReportVectorSoll = Value
        End Set
    End Property

    Public Property UnflippedSurfaceVector As Vektor3
        Get
            Return _UnflippedSurfaceVector
        End Get
        Set(Value As Vektor3)
            _UnflippedSurfaceVector = Value
        End Set
    End Property

    Public Property TransOffset_List() As List(Of PCDLRN.Command)
        Get
            Return _TransOffset_List
        End Get
        Set(value As List(Of PCDLRN.Command))
            _TransOffset_List = value
        End Set
    End Property

    ''' <summary>
    ''' Derives the offset along the measurement direction from Thick. The branches are tested in
    ''' order: a VW hole on the first row returns Thick re-formatted through CDbl and CStr in the
    ''' current culture; an incomplete second vector (I2, J2 or K2 empty) or an empty Thick returns
    ''' Thick unchanged, which may itself be empty; otherwise Thick is divided by the cosine of the
    ''' angle between the measurement vector and the surface vector.
    ''' </summary>
    Public ReadOnly Property ThicknessOffset() As String
        Get
            If VerifyIf.IsVWHoleOnFirstRow(Me.GetMessStrategyName) AndAlso Not String.IsNullOrEmpty(Me.Thick) Then
                Return CStr(CDbl(Me.Thick))
            ElseIf String.IsNullOrEmpty(Me.I2) OrElse String.IsNullOrEmpty(Me.J2) OrElse String.IsNullOrEmpty(Me.K2) Then
                Return Me.Thick
            ElseIf String.IsNullOrEmpty(Me.Thick) Then
                Return Me.Thick
            Else
                ' I, J and K are converted without an empty check, so on this path they must be
                ' numeric or the getter throws.
                Dim MVektor As New WAI.Vektor3(CDbl(Me.I), CDbl(Me.J), CDbl(Me.K))
                MVektor.Normalize()

                Dim SurfaceVektor As New WAI.Vektor3(CDbl(Me.I2), CDbl(Me.J2), CDbl(Me.K2))

                ' The surface vector is projected in relation to the normalized measurement vector
                ' and normalized again before the angle is taken.
                SurfaceVektor = WAI.Structures.Vektor3.GetOrthoganalProjectedVector(MVektor, SurfaceVektor)
                SurfaceVektor.Normalize()

                ' WinkelZwischen is read in degrees, as the conversion to radians on the next line
                ' shows.
                Dim Winkel As Double = WAI.Structures.Vektor3.WinkelZwischen(SurfaceVektor, MVektor)

                ' Example: Thick 2 with an angle of 60 degrees gives 2 / 0.5 = 4, an angle of 0
                ' keeps 2, and angles close to 90 degrees make the result grow without bound; the
                ' value is rounded to three decimals.
                Return CStr(System.Math.Round(CDbl(Me.Thick) / System.Math.Cos(Winkel * System.Math.PI / 180), 3))
            End If
        End Get
    End Property

    Public Property ThicknessOffsetWritten() As Double
        Get
            Return _ThicknessOffsetWritten
        End Get
        Set(value As Double)
            _ThicknessOffsetWritten = value
        End Set
    End Property

    Public Overridable Property PCDDimensionID As String
        Get
            Return _PCDDimensionID
        End Get
        Set(Value As String)
            _PCDDimensionID = Value
        End Set
    End Property

    Public Overridable Property RecallAlignmentCommand As PCDLRN.Command
        Get
            Return _RecallAlignmentCommand
        End Get
        Set(Value As PCDLRN.Command)
            _RecallAlignmentCommand = Value
        End Set
    End Property


    ''' <summary>
    ''' PCD_ID of the Recall Alignment Ausrichtung command
    ''' </summary>
    Public Overridable Property RecallAlignmentID As String
        Get
            Return _RecallAlignmentID
        End Get
        Set(Value As String)
            _RecallAlignmentID = Value
        End Set
    End Property


    Public Overridable Property RPSAlignmentFeature As o321AlignmentFeature
        Get
            Return _RRSAlignmentFeature
        End Get
        Set(Value As o321AlignmentFeature)
            _RRSAlignmentFeature = Value
        End Set
    End Property


    ''' <summary>
    ''' Gives the point the probe retracts to: Center moved along Vector by the retract setting plus
    ''' the theoretical probe radius, then converted into the local coordinates of the given
    ''' command. Example: retract 2 and probe radius 1.5 move the point 3.5 times Vector away from
    ''' Center; with an active laser probe the radius part is 0.
    ''' </summary>
    Public ReadOnly Property RetractMove(_cmd As PCDLRN.Command) As WAI.Point
        Get
            Dim _RetractTranslation As Double = Me.GetCurrentRetract(_cmd) + Me.GetCurrentTheoProbeRad(_cmd)
            Return (Me.Center + _RetractTranslation * Me.Vector).ToLocalCoordinates(_cmd)
        End Get
    End Property

    Public Property IsWrittenAs() As ClsWriteMode Implements ICSVFeature.IsWrittenAs
        Get
            Return _IsWrittenAs
        End Get
        Set(Value As ClsWriteMode)
            _IsWrittenAs = Value
        End Set
    End Property

    Public Property WritePOPointCase As ENUM_WRITEPOPOINTCASE
        Get
            Return _WritePOPointCase
        End Get
        Set(Value As ENUM_WRITEPOPOINTCASE)
            _WritePOPointCase = Value
        End Set
    End Property

    ''' <summary>
    ''' Speichert die ID des OPR Features einer Ausrichtung in welcher ein POPunkt abgeleitet wird
    ''' </summary>
    Public Property IDOfOPRForPOPunktInAlignment As String
        Get
            Return _IDOfOPRForPOPunktInAlignment
        End Get
        Set(Value As String)
            _IDOfOPRForPOPunktInAlignment = Value
        End Set
    End Property


    ''' <summary>
    ''' Stores the values which are needed from the INS File to be written in the Dictionary
    ''' </summary>
    ''' <value>The import dictionary.</value>
    ''' <returns>TRACKFEATUREINPUTVARIABLES, VALUEINDICATOR</returns>
    Public Property ImportDictionary As Dictionary(Of String, String)
        Get
            Return _ImportDictionary
        End Get
        Set(value As Dictionary(Of String, String))
            _ImportDictionary = value
        End Set
    End Property

    Public Property ImportType As ENUM_IMPORT_FROM
        Get
            Return _ImportType
        End Get
        Set(value As ENUM_IMPORT_FROM)
            _ImportType = value
        End Set
    End Property

    ''' <summary>
    ''' Each d-accessor here parses its string field with CDbl in the current culture and returns
    ''' NaN when the field is Nothing or empty, so callers must test with Double.IsNaN, since NaN
    ''' never equals itself; a non-numeric string throws from the getter instead.
    ''' </summary>
    Public ReadOnly Property dX As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.X) Then _Value = CDbl(Me.X)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dY As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.Y) Then _Value = CDbl(Me.Y)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dZ As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.Z) Then _Value = CDbl(Me.Z)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dI As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.I) Then _Value = CDbl(Me.I)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dJ As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.J) Then _Value = CDbl(Me.J)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dK As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.K) Then _Value = CDbl(Me.K)
            Return _Value
        End Get
    End Property


    Public ReadOnly Property dI1 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.I1) Then _Value = CDbl(Me.I1)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dJ1 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.J1) Then _Value = CDbl(Me.J1)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dK1 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.K1) Then _Value = CDbl(Me.K1)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dI2 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.I2) Then _Value = CDbl(Me.I2)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dJ2 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.J2) Then _Value = CDbl(Me.J2)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dK2 As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.K2) Then _Value = CDbl(Me.K2)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dIUnflipped As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.IUnflipped) Then _Value = CDbl(Me.IUnflipped)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dJUnflipped As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.JUnflipped) Then _Value = CDbl(Me.JUnflipped)
            Return _Value
        End Get
    End Property

    Public ReadOnly Property dKUnflipped As Double
        Get
            Dim _Value As Double = Double.NaN
            If Not String.IsNullOrEmpty(Me.KUnflipped) Then _Value = CDbl(Me.KUnflipped)
            Return _Value
        End Get
    End Property

    Public Property EnumVWMP As ENUM_VWMP
        Get
            Return _EnumVWMP
        End Get
        Set(value As ENUM_VWMP)
            _EnumVWMP = value
        End Set
    End Property

    ''' <summary>
    ''' In welchem Schritt ist das Feature?
    ''' Wird nur als Second Performance Indikator für die Planung gebraucht
    ''' </summary>
    Public Property StatusBarInfoTwo As ClsStatusBarInfo
        Get
            Return _StatusBarInfoTwo
        End Get
        Set(value As ClsStatusBarInfo)
            _StatusBarInfoTwo = value
        End Set
    End Property

    Public Property AsyncBackgroundWorker As BackgroundWorker
        Get
            Return _AsyncBackgroundWorker
        End Get
        Set(value As BackgroundWorker)
            _AsyncBackgroundWorker = value
        End Set
    End Property

    Public Property EnumSchritt As ENUM_SCHRITT
        Get
            Return _EnumSchritt
        End Get
        Set(value As ENUM_SCHRITT)
            _EnumSchritt = value
        End Set
    End Property
    ''' <summary>
    ''' Fragt eine Liste der Features auf welchen sich das gegenständliche Feature bezieht
    ''' An dieser Stelle sind die Dimensions und die Funktionen gemeint
    ''' Wird in der SQL Funktions Applikation für bestehende FIPs  gebraucht
    ''' </summary>
    Public Sub CollectReferencedFeaturesRecursive(ByVal _IPE As IppDmsNS.IPE,
                                                ByVal _IppDmsPlan As IppDMSwh.IPlan)
        Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, "CollectReferencedFeaturesRecursive")
        Try
            Dim GeometricIPE As IppDmsNS.IPE_Geometric = TryCast(_IPE, IppDmsNS.IPE_Geometric)

            ' Compares the simple runtime type name, so an element of type IPE_Group ends the
            ' method here; a Nothing element throws on GetType, and that exception, like any other
            ' in this method, is shown in a warning box and not passed on.
            Select Case _IPE.GetType.Name
                Case "IPE_Group"
                    'Wenn ein Feature eine Gruppe ist, dann soll die Funktion verlassen werden, da eine Gruppe nichts zu Ausrichten hat 
                    Exit Sub

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Public Function GetPCDLevelAxis(_PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE) As PCDLRN.ENUM_AXIS_TYPE
        Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, "GetPCDLevelAxis")
        Return CType(-1, PCDLRN.ENUM_AXIS_TYPE)
    End Function


    ''' <summary>
    ''' Gets A ClsCommandWrapper array with two entries.
    ''' The first entry contains the command where the geometry feature terminates 
    ''' the second entry contains the command where the definition of the feature ends
    ''' the feature geometry feature must end on a contour point
    ''' for tolerance manipulations the command returns the first move to the location
    ''' please note that begin of the definition of a feature must not be on that list 
    ''' </summary>
    Public Function GetCommandRange(ByVal _Cmds As PCDLRN.Commands) As ClsCommandWrapper()
        Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, "GetCommandRange")
        ' Two empty slots. This array is returned only after an exception was caught, so the
        ' caller then gets an array of two Nothing entries, whereas a missing command or missing
        ' contour commands give Nothing itself.
        Dim ComdWrapperArray(1) As ClsCommandWrapper
        Try
            ' The feature ID is the key into the command collection; when the lookup yields
            ' Nothing the method returns Nothing.
            Dim UIDCmd As PCDLRN.Command = _Cmds.Item(Me.ID)
            If UIDCmd Is Nothing Then
                Return Nothing
            End If
            Dim UidCmdWrapper As New ClsCommandWrapper(UIDCmd, Nothing)
            If UidCmdWrapper Is Nothing Then
                Return Nothing
            End If
            If UidCmdWrapper.IsESF Then
                'A geometry feature created by ESF has its Geometry only on that move
                'There are no more moves in the Laser program although the moves up and down are distributed on measure blocks in the prg.
                'in that case the definition must end on the same line
                'the reason for that behaviour is that it is not allowed to change or delete moves from an ESF file, otherwise the user interactions cannot be found uniquely.
                Return {UidCmdWrapper, UidCmdWrapper}
            End If
            ' Both ends come from the contour point commands of the ID command; if either one is
            ' missing the method returns Nothing.
            Dim FirstCommand As ClsCommandWrapper = UidCmdWrapper.Uid.GetFirstCommandOnContourPoint
            Dim lastCommand As ClsCommandWrapper = UidCmdWrapper.Uid.GetLastCommandOnContourPoint
            If FirstCommand IsNot Nothing AndAlso lastCommand IsNot Nothing Then
                ' special case where we have a point with only one command
                ' e.g create alignment
                If CInt(FirstCommand.Type) = 150 AndAlso
                    CInt(lastCommand.Type) = 150 AndAlso
                    (FirstCommand.WMove.WXYZ.ToWaiPoint - lastCommand.WMove.WXYZ.ToWaiPoint).Lenght < 1 Then
                    ' Reached only when both commands carry type code 150 and their positions lie
                    ' less than 1 unit apart (0.4, for example), so the contour pair itself forms
                    ' the range instead of the ID command.
                    Return {FirstCommand, lastCommand}
                End If
                ' Otherwise the range runs from the ID command to the command found as the
                ' feature's location end dimension.
                Dim Endcmdwrapper As New ClsCommandWrapper(UidCmdWrapper.WFeature.FindFeatureLocationEndDimensionCommand, Nothing)
                Return {UidCmdWrapper, Endcmdwrapper}
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ComdWrapperArray
    End Function

    ''' <summary>
    ''' Var1 is halved and compared with retract plus probe radius and with prehit plus probe
    ''' radius. If either sum exceeds the half, the result is capped at the half minus the probe
    ''' radius; otherwise the larger of prehit and retract, plus the radius, is returned.
    ''' </summary>
    Public Function GetMaximumPrehitAndRetract(ByVal Cmd As PCDLRN.Command) As Double
        Dim ReturnValue As Double = Double.NaN
        'Solves the Retract move at the current position which is stored by the prehit and retract variables

        Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, "GetMaximumPrehitAndRetract")
        Try
            ' A missing command throws into the catch below, so the caller sees a warning box and
            ' gets NaN; a non-numeric Var1 ends the same way.
            If Cmd Is Nothing Then Throw New Exception("Cmd Is Nothing")

            Dim PrgLine As PCDLRN.PrgLine = TryCast(Cmd.Parent, PCDLRN.PrgLine)

            Dim _Retract As Double = Me.GetCurrentRetract(Cmd)
            Dim _Prehit As Double = Me.GetCurrentPrehit(Cmd)

            Dim BohrerDurchmesserOld As Double = CDbl(Me.Var1) / 2
            Dim TheoProbeRad As Double = Me.GetCurrentTheoProbeRad(Cmd)

            'Fall 1: Aufmaß Aktiv, oder kein Prehit gesetzt. Deswegen hält der realteile.
            'Prehit und Retract müssen abgesucht werden, welcher von beiden größer ist 
            ' ---------------------------------------------------------------------
            If (BohrerDurchmesserOld < (_Retract + TheoProbeRad)) Or
                (BohrerDurchmesserOld < (_Prehit + TheoProbeRad)) Then

                ' Example: Var1 10 gives 5; with probe radius 1, retract 2 and prehit 5, prehit
                ' plus radius is 6, which is above 5, so the result is 5 - 1 = 4.
                ReturnValue = BohrerDurchmesserOld - TheoProbeRad

                Return ReturnValue
            End If

            ' Example without the cap: Var1 10, radius 1, retract 2 and prehit 3 give 3 + 1 = 4;
            ' equal prehit and retract also take this branch.
            If _Prehit >= _Retract Then

                ReturnValue = _Prehit + TheoProbeRad

                Return ReturnValue
            End If

            ReturnValue = _Retract + TheoProbeRad

            Return ReturnValue

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Asks the command to solve the Retract setting at its position. A Nothing command returns 0
    ''' without a message, and a failing expression shows a warning box and also returns 0, so
    ''' callers cannot tell a zero setting from a failure.
    ''' </summary>
    Public Function GetCurrentRetract(ByRef Cmd As PCDLRN.Command) As Double
        Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetCurrentRetract")
        Dim ReturnValue As Double = 0
        Try
            If Cmd IsNot Nothing Then
                ReturnValue = CDbl(Cmd.SolveExpression("GetSetting(""Retract"")").DoubleValue)
            Else
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same pattern as GetCurrentRetract, for the Prehit setting: 0 for a Nothing command and 0
    ''' after a failure.
    ''' </summary>
    Public Function GetCurrentPrehit(ByVal Cmd As PCDLRN.Command) As Double
        Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetCurrentPrehit")
        Dim ReturnValue As Double = 0
        Try
            If Cmd IsNot Nothing Then
                ReturnValue = CDbl(Cmd.SolveExpression("GetSetting(""Prehit"")").DoubleValue)
            Else
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns half of the theoretical probe diameter solved at the command. An active laser probe
    ''' returns 0 before the command is asked at all. A solved diameter of 0 is reported as an
    ''' error, yet the method still returns 0 in that case, because ReturnValue already holds 0.
    ''' </summary>
    Public Function GetCurrentTheoProbeRad(ByVal Cmd As PCDLRN.Command) As Double
        Dim ReturnValue As Double = 0
        Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetCurrentTheoProbeRad")
        Try

            If VerifyIf.IsLaserProbeActive(Cmd) Then
                ReturnValue = 0
                Return ReturnValue
            End If

            If Cmd IsNot Nothing Then
                Dim WertDouble As Double = CDbl(Cmd.SolveExpression("PROBEDATA(""TDIAM"")").DoubleValue)
                ReturnValue = WertDouble / 2
                If ReturnValue = 0 Then Throw New Exception("GetCurrentTheoProbeRad = 0")
            Else
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Ermittelt die normal anzahl Schritte, ohne Flip und CPN
    ''' </summary>
    Public Function GetStepsForVWNorm() As Integer
        ' Maps EnumVWMP to a fixed step count, so DK gives 60. Several codes share a count (CA, GA
        ' and HA all give 23), and any code not listed falls through to -1. That includes the
        ' codes written by Get_MessStrategyFromStandardPart, such as LE or HM.
        Dim Result As Integer = -1
        Try
            Select Case Me.EnumVWMP

                Case ENUM_VWMP.CA
                    Return 23
                Case ENUM_VWMP.CB
                    Return 29
                Case ENUM_VWMP.CK
                    Return 37
                Case ENUM_VWMP.DG
                    Return 31
                Case ENUM_VWMP.DH
                    Return 42
                Case ENUM_VWMP.DK
                    Return 60
                Case ENUM_VWMP.EG
                    Return 38
                Case ENUM_VWMP.EH
                    Return 44
                Case ENUM_VWMP.EK
                    Return 67
                Case ENUM_VWMP.GA
                    Return 23
                Case ENUM_VWMP.GB
                    Return 29
                Case ENUM_VWMP.GK
                    Return 43
                Case ENUM_VWMP.HA
                    Return 23
                Case ENUM_VWMP.HB
                    Return 29
                Case ENUM_VWMP.HK
                    Return 37
                Case ENUM_VWMP.IG
                    Return 31
                Case ENUM_VWMP.II
                    Return 60
                Case ENUM_VWMP.IK
                    Return 60
            End Select


        Catch ex As Exception
            Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "GetStepsForVWNorm")
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Reads the alignment axis information from CommentLine and writes it into the feature
    ''' </summary>
    Public Function Assign_AlignmentAxisFromCommentLine() As Boolean
        Dim ReturnValue As Boolean = False
        Try
            If TXT Is Nothing Then Return False
        Catch ex As Exception
            Dim ProzedurName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                                                       ConstClassName,
                                                       "Assign_AlignmentAxisFromCommentLine")

            MessageBox.Show(ex.Message, ProzedurName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Bestimmt auf dem Pcd Level die Achse an der das Feature (Hauptsächlich eine Ebene) ausgerichtet wurde
    ''' </summary>
    Public Function Get_FeaturePCDLevelAxis() As PCDLRN.ENUM_AXIS_TYPE

        ' This starting value is what the method returns when I, J or K cannot be converted, after
        ' the warning box has been shown.
        Dim Orientation As PCDLRN.ENUM_AXIS_TYPE = CType(1, PCDLRN.ENUM_AXIS_TYPE)
        Try
            Dim Vektor As New WAI.Vektor3(CDbl(Me.I), CDbl(Me.J), CDbl(Me.K))
            Vektor.Normalize()

            Orientation = WAI.Structures.Vektor3.GetPCDLevelAxisForVW(Vektor, False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_FeaturePCDLevelAxis", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return Orientation
    End Function

    ''' <summary>
    ''' Enables the IsChange statuses for all properties with a value
    ''' </summary>
    Public Function SetIsChangeStatus() As Boolean
        Dim ReturnValue As Boolean = False
        Try
            ' Sets each listed flag to True without checking whether the property holds a value.
            ' IsChangeOn_RMEAS, IsChangeOn_InternalRMEASFeatureID and IsChangeOn_FidesLines are
            ' left as they are.
            IsChangeOn_ID = True
            IsChangeOn_X = True
            IsChangeOn_Y = True
            IsChangeOn_Z = True
            IsChangeOn_I = True
            IsChangeOn_J = True
            IsChangeOn_K = True

            IsChangeOn_I1 = True
            IsChangeOn_J1 = True
            IsChangeOn_K1 = True
            IsChangeOn_I2 = True
            IsChangeOn_J2 = True
            IsChangeOn_K2 = True
            IsChangeOn_UpTolItem_1 = True
            IsChangeOn_UpTolItem_2 = True
            IsChangeOn_UpTolItem_3 = True
            IsChangeOn_UpTolItem_4 = True
            IsChangeOn_UpTolItem_5 = True
            IsChangeOn_LoTolItem_1 = True
            IsChangeOn_LoTolItem_2 = True
            IsChangeOn_LoTolItem_3 = True
            IsChangeOn_LoTolItem_4 = True
            IsChangeOn_LoTolItem_5 = True
            IsChangeOn_T1 = True
            IsChangeOn_T2 = True
            IsChangeOn_T3 = True
            IsChangeOn_VAR1 = True
            IsChangeOn_VAR2 = True
            IsChangeOn_Thick = True
            IsChangeOn_Rad = True
            IsChangeOn_Normteil = True
            IsChangeOn_Skip = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "SetIsChangeStatus", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' The Routine searches the Strategy name from different formats. It is an universal routine for all Companies.
    ''' </summary>
    Public Function GetMessStrategyName() As String Implements ICSVFeature.GetMessStrategyName
        ' Resolution order: the feature's own MST first, then the OPR feature's MST but only when
        ' the feature is measured inside a contour point, and last a name built from
        ' CSVFeatureName or CSVFeatureType for the companies listed below. Other companies, and
        ' listed ones whose name is not 14 characters and not a PLN, get Nothing. There is no Try
        ' here, so a Nothing CSVFeatureName on the company path throws to the caller.
        Dim ReturnValue As String = Nothing
        If MST IsNot Nothing Then
            Return MST.StrategyName
        Else
            If IsMeasuredAsFeatureInsideAContourPoint AndAlso OPR IsNot Nothing AndAlso OPR.CSVFeature IsNot Nothing AndAlso OPR.CSVFeature.MST IsNot Nothing Then
                ReturnValue = OPR.CSVFeature.MST.StrategyName
            Else
                Select Case CSVSettings.Firma
                    Case ENUM_COMPANIES.NOT_SET, ENUM_COMPANIES.TELRILIN, ENUM_COMPANIES.SELVERIO
                        ' Only names of exactly 14 characters carry a code, taken from the last
                        ' two characters, so a name ending in CA gives TELRILIN_CA. This check comes
                        ' before the PLN test, so a 14-character plane name still gets its code
                        ' from the name.
                        If Me.CSVFeatureName.Length = 14 Then
                            Dim VWCODE As String = Me.CSVFeatureName.Substring(12, 2)
                            ReturnValue = "TELRILIN_" & VWCODE
                        ElseIf String.Equals(Me.CSVFeatureType, "PLN") Then
                            ' A plane without a code in its name gets TELRILIN_ followed by two
                            ' underscores.
                            ReturnValue = "TELRILIN___"
                        End If

                End Select

            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Unlike GetMessStrategyName, this falls back to the OPR feature's MST without needing a
    ''' contour point and never builds a name; Nothing is returned when neither MST exists.
    ''' </summary>
    Public Function GetMessStrategyNameFromCSVFeatureOrOPR() As String
        Dim ReturnValue As String = Nothing
        Try
            If MST IsNot Nothing Then
                Return MST.StrategyName
            ElseIf (OPR IsNot Nothing AndAlso OPR.CSVFeature IsNot Nothing AndAlso OPR.CSVFeature.MST IsNot Nothing) Then
                Return OPR.CSVFeature.MST.StrategyName
            Else
                Return ReturnValue
            End If
        Catch ex As Exception
            Dim MethodeNameName As String = "GetMessStrategyNameFromCSVFeatureOrOPR()"
            MessageBox.Show(ex.Message, MethodeNameName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns String.Empty when there is no MST. Otherwise it starts from MST.StrategyName and
    ''' replaces it with a fixed code when Normteil has one of the handled types. Each replacement
    ''' also writes EnumVWMP, so calling this changes what GetStepsForVWNorm and other EnumVWMP
    ''' readers see. MST_PARAMETER and unhandled types keep the MST name and leave EnumVWMP alone.
    ''' </summary>
    Public Function Get_MessStrategyFromStandardPart() As String

        If MST Is Nothing Then
            Return String.Empty
        End If

        Get_MessStrategyFromStandardPart = MST.StrategyName

        Try
            If Not Me.Normteil Is Nothing Then
                Select Case Me.Normteil.Typ
                    Case NORMTEILTYP.MST_PARAMETER
                    Case NORMTEILTYP.GEWINDE
                        Get_MessStrategyFromStandardPart = "TELRILIN_LE"
                        EnumVWMP = ENUM_VWMP.LE
                    Case NORMTEILTYP.KUGEL
                        Get_MessStrategyFromStandardPart = "TELRILIN_LC"
                        EnumVWMP = ENUM_VWMP.LC
                    Case NORMTEILTYP.KEGEL
                        ' A cone with a measured base plane or a DA above 0 gets LA; one with a DA
                        ' of 0 or below and no base plane gets LF.
                        If Me.Normteil.Kegel.IsMeasureBasePlane OrElse
                        Me.Normteil.Kegel.DA > 0 Then
                            Get_MessStrategyFromStandardPart = "TELRILIN_LA"
                            EnumVWMP = ENUM_VWMP.LA
                        Else
                            Get_MessStrategyFromStandardPart = "TELRILIN_LF"
                            EnumVWMP = ENUM_VWMP.LF
                        End If
                    Case NORMTEILTYP.GEWINDESTIFT
                        Get_MessStrategyFromStandardPart = "TELRILIN_LD"
                        EnumVWMP = ENUM_VWMP.LD
                    Case NORMTEILTYP.ZYLINDER
                        If Me.Normteil.Zylinder.IsMeasureBasePlane Then
                            Get_MessStrategyFromStandardPart = "TELRILIN_LB"
                            EnumVWMP = ENUM_VWMP.LB
                        Else
                            Get_MessStrategyFromStandardPart = "TELRILIN_LG"
                            EnumVWMP = ENUM_VWMP.LG
                        End If
                    Case NORMTEILTYP.HUTMUTTER
                        Get_MessStrategyFromStandardPart = "TELRILIN_HM"
                        EnumVWMP = ENUM_VWMP.HM
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_MessStrategyFromStandardPart()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 whenever MST is Nothing, even if a Normteil is set, and 0 for threads and
    ''' unhandled types. A ball adds D and T (D 10 and T 2 give 12), and each other handled type
    ''' returns its H.
    ''' </summary>
    Public Function Get_NormteilLänge() As Double

        If MST Is Nothing Then
            Return 0
        End If
        Get_NormteilLänge = 0
        Try
            If Not Me.Normteil Is Nothing Then
                Select Case Me.Normteil.Typ
                    Case NORMTEILTYP.GEWINDE
                        Get_NormteilLänge = 0
                    Case NORMTEILTYP.KUGEL
                        Get_NormteilLänge = Me.Normteil.Kugel.D + Me.Normteil.Kugel.T
                    Case NORMTEILTYP.KEGEL
                        Get_NormteilLänge = Me.Normteil.Kegel.H
                    Case NORMTEILTYP.GEWINDESTIFT
                        Get_NormteilLänge = Me.Normteil.Gewindestift.H
                    Case NORMTEILTYP.ZYLINDER
                        Get_NormteilLänge = Me.Normteil.Zylinder.H
                    Case NORMTEILTYP.HUTMUTTER
                        Get_NormteilLänge = Me.Normteil.Hutmutter.H
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_NormteilLänge()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function
    ''' <summary>
    ''' Returns the original messstrategy name from the inputformat. Just in the case of a VW Norm the Common.Companies.TELRILIN_ is inserted
    ''' </summary>
    Public Function GetOriginalMessStrategyName() As String
        Dim ReturnValue As String = String.Empty

        Try
            If MST IsNot Nothing Then

                Dim values As String() = Nothing
                ' With an input line, the fourth comma-separated field is returned as it stands,
                ' spaces included, so "a, b, c, DK" gives " DK". A line with fewer than four
                ' fields throws, is reported, and yields String.Empty.
                If Not MST.CSVInputLine Is Nothing Then
                    values = MST.CSVInputLine.Split(","c)
                    If values(3) Is Nothing Then
                        Exit Try
                    End If
                    ReturnValue = values(3)
                    Return ReturnValue
                End If

                ' Reached when there is an MST without an input line. MP is checked for Nothing
                ' and empty before the prefix is added, so the bare TELRILIN_ prefix is never
                ' returned; String.Empty comes back instead.
                If MP Is Nothing OrElse String.IsNullOrEmpty(MP) Then
                    Exit Try
                End If
                ReturnValue = "TELRILIN_" & MP
                Return ReturnValue
            End If


            ' Reached only without an MST; MP is passed through unprefixed and may be Nothing.
            ReturnValue = MP
        Catch ex As Exception
            Trace.WriteLine("GetOriginalMessStrategyName - " & ex.Message)
            MessageBox.Show(ex.Message, "GetOriginalMessStrategyName", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return ReturnValue
    End Function

  End Class
End Namespace
