'------------------------------------------------------------------------------
' Strongly typed access to My Project\Resources.resx (progress texts of the IXVIVANIpp export).
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Common.EllaVel.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ReportProgress_OpenGroup() As String
            Get
                Return ResourceManager.GetString("ReportProgress_OpenGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReportProgress_ProcessingCommentLines() As String
            Get
                Return ResourceManager.GetString("ReportProgress_ProcessingCommentLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReportProgress_ReadingFeature() As String
            Get
                Return ResourceManager.GetString("ReportProgress_ReadingFeature", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
