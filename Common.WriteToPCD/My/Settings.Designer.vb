Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.1.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

#Region "Funktion zum automatischen Speichern von My.Settings"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AA")>  _
        Public Property NextFreeDatum() As String
            Get
                Return CType(Me("NextFreeDatum"),String)
            End Get
            Set
                Me("NextFreeDatum") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("FZ")>  _
        Public Property ConstPlaneID() As String
            Get
                Return CType(Me("ConstPlaneID"),String)
            End Get
            Set
                Me("ConstPlaneID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LZ")>  _
        Public Property ConstLineID() As String
            Get
                Return CType(Me("ConstLineID"),String)
            End Get
            Set
                Me("ConstLineID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterPlane_L() As Integer
            Get
                Return CType(Me("CounterPlane_L"),Integer)
            End Get
            Set
                Me("CounterPlane_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterLine_L() As Integer
            Get
                Return CType(Me("CounterLine_L"),Integer)
            End Get
            Set
                Me("CounterLine_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DZ")>  _
        Public Property ConstAlignmentID() As String
            Get
                Return CType(Me("ConstAlignmentID"),String)
            End Get
            Set
                Me("ConstAlignmentID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterAlignment_L() As Integer
            Get
                Return CType(Me("CounterAlignment_L"),Integer)
            End Get
            Set
                Me("CounterAlignment_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PZ")>  _
        Public Property ConstPointID() As String
            Get
                Return CType(Me("ConstPointID"),String)
            End Get
            Set
                Me("ConstPointID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterPoint_L() As Integer
            Get
                Return CType(Me("CounterPoint_L"),Integer)
            End Get
            Set
                Me("CounterPoint_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CZ")>  _
        Public Property ConstMeasCircleID() As String
            Get
                Return CType(Me("ConstMeasCircleID"),String)
            End Get
            Set
                Me("ConstMeasCircleID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterConstCircle_L() As Integer
            Get
                Return CType(Me("CounterConstCircle_L"),Integer)
            End Get
            Set
                Me("CounterConstCircle_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sLanguage() As String
            Get
                Return CType(Me("sLanguage"),String)
            End Get
            Set
                Me("sLanguage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bGruppieren() As Boolean
            Get
                Return CType(Me("bGruppieren"),Boolean)
            End Get
            Set
                Me("bGruppieren") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property CheckDistanceLochsuche() As Integer
            Get
                Return CType(Me("CheckDistanceLochsuche"),Integer)
            End Get
            Set
                Me("CheckDistanceLochsuche") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CheckDistance() As Integer
            Get
                Return CType(Me("CheckDistance"),Integer)
            End Get
            Set
                Me("CheckDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bSuchlauf1() As Boolean
            Get
                Return CType(Me("bSuchlauf1"),Boolean)
            End Get
            Set
                Me("bSuchlauf1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSuchlauf2() As Boolean
            Get
                Return CType(Me("bSuchlauf2"),Boolean)
            End Get
            Set
                Me("bSuchlauf2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SLZ")>  _
        Public Property ConstSlotID() As String
            Get
                Return CType(Me("ConstSlotID"),String)
            End Get
            Set
                Me("ConstSlotID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterSlot_L() As Integer
            Get
                Return CType(Me("CounterSlot_L"),Integer)
            End Get
            Set
                Me("CounterSlot_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsEinDrehenUeberWinkel() As Boolean
            Get
                Return CType(Me("IsEinDrehenUeberWinkel"),Boolean)
            End Get
            Set
                Me("IsEinDrehenUeberWinkel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property MoveDistance() As Double
            Get
                Return CType(Me("MoveDistance"),Double)
            End Get
            Set
                Me("MoveDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsMoveAfter() As Boolean
            Get
                Return CType(Me("IsMoveAfter"),Boolean)
            End Get
            Set
                Me("IsMoveAfter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bSuchlauf0() As Boolean
            Get
                Return CType(Me("bSuchlauf0"),Boolean)
            End Get
            Set
                Me("bSuchlauf0") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Suchlauf1() As Integer
            Get
                Return CType(Me("Suchlauf1"),Integer)
            End Get
            Set
                Me("Suchlauf1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CLY")>  _
        Public Property ConstCylinderID() As String
            Get
                Return CType(Me("ConstCylinderID"),String)
            End Get
            Set
                Me("ConstCylinderID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterCylinder_L() As Integer
            Get
                Return CType(Me("CounterCylinder_L"),Integer)
            End Get
            Set
                Me("CounterCylinder_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CON")>  _
        Public Property ConstConeID() As String
            Get
                Return CType(Me("ConstConeID"),String)
            End Get
            Set
                Me("ConstConeID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterCone_L() As Integer
            Get
                Return CType(Me("CounterCone_L"),Integer)
            End Get
            Set
                Me("CounterCone_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bWriteAlignmentMatrix() As Boolean
            Get
                Return CType(Me("bWriteAlignmentMatrix"),Boolean)
            End Get
            Set
                Me("bWriteAlignmentMatrix") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterDist() As Integer
            Get
                Return CType(Me("CounterDist"),Integer)
            End Get
            Set
                Me("CounterDist") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DSX")>  _
        Public Property ConstDistX_ID() As String
            Get
                Return CType(Me("ConstDistX_ID"),String)
            End Get
            Set
                Me("ConstDistX_ID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DSY")>  _
        Public Property ConstDistY_ID() As String
            Get
                Return CType(Me("ConstDistY_ID"),String)
            End Get
            Set
                Me("ConstDistY_ID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DSZ")>  _
        Public Property ConstDistZ_ID() As String
            Get
                Return CType(Me("ConstDistZ_ID"),String)
            End Get
            Set
                Me("ConstDistZ_ID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DSE")>  _
        Public Property ConstDistE_ID() As String
            Get
                Return CType(Me("ConstDistE_ID"),String)
            End Get
            Set
                Me("ConstDistE_ID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("GF")>  _
        Public Property ConstGenericFeatID() As String
            Get
                Return CType(Me("ConstGenericFeatID"),String)
            End Get
            Set
                Me("ConstGenericFeatID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterGenericFeat_L() As Integer
            Get
                Return CType(Me("CounterGenericFeat_L"),Integer)
            End Get
            Set
                Me("CounterGenericFeat_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterAlignment_R() As Integer
            Get
                Return CType(Me("CounterAlignment_R"),Integer)
            End Get
            Set
                Me("CounterAlignment_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterPlane_R() As Integer
            Get
                Return CType(Me("CounterPlane_R"),Integer)
            End Get
            Set
                Me("CounterPlane_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterLine_R() As Integer
            Get
                Return CType(Me("CounterLine_R"),Integer)
            End Get
            Set
                Me("CounterLine_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterSlot_R() As Integer
            Get
                Return CType(Me("CounterSlot_R"),Integer)
            End Get
            Set
                Me("CounterSlot_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterPoint_R() As Integer
            Get
                Return CType(Me("CounterPoint_R"),Integer)
            End Get
            Set
                Me("CounterPoint_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterGenericFeat_R() As Integer
            Get
                Return CType(Me("CounterGenericFeat_R"),Integer)
            End Get
            Set
                Me("CounterGenericFeat_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterConstCircle_R() As Integer
            Get
                Return CType(Me("CounterConstCircle_R"),Integer)
            End Get
            Set
                Me("CounterConstCircle_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterCylinder_R() As Integer
            Get
                Return CType(Me("CounterCylinder_R"),Integer)
            End Get
            Set
                Me("CounterCylinder_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterCone_R() As Integer
            Get
                Return CType(Me("CounterCone_R"),Integer)
            End Get
            Set
                Me("CounterCone_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterMeasCircle_L() As Integer
            Get
                Return CType(Me("CounterMeasCircle_L"),Integer)
            End Get
            Set
                Me("CounterMeasCircle_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterMeasCircle_R() As Integer
            Get
                Return CType(Me("CounterMeasCircle_R"),Integer)
            End Get
            Set
                Me("CounterMeasCircle_R") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SPH")>  _
        Public Property ConstSphereID() As String
            Get
                Return CType(Me("ConstSphereID"),String)
            End Get
            Set
                Me("ConstSphereID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterSphere_L() As Integer
            Get
                Return CType(Me("CounterSphere_L"),Integer)
            End Get
            Set
                Me("CounterSphere_L") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CounterSphere_R() As Integer
            Get
                Return CType(Me("CounterSphere_R"),Integer)
            End Get
            Set
                Me("CounterSphere_R") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
