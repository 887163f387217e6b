Imports System.Resources

Namespace Localize
    ' The task-dialog and enumeration helpers that StringRes.Make_ResX calls. No Localize_* section
    ' (nor any other part) reads a key of these dialogs, and the enumeration texts that
    ' Localize_Enumeration reads are written by StringRes.Localize_Enumerations, so these helpers
    ' add no entries to the writer.

    Friend Module Module_LocalizeTaskDialog
        ''' <summary>
        ''' Both Subs in this module have empty bodies, so w and sLanguage are accepted but never
        ''' read. Any language code, including Nothing, returns at once and leaves w exactly as the
        ''' caller passed it.
        ''' </summary>
        Public Sub Localize_RMEASTaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_FeatureAlreadsExistsTaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    ''' <summary>
    ''' Each Sub in the modules below has the same (w, sLanguage) parameter list as
    ''' LocalizeTheContextMenuStrips, so a caller can pass them the same writer and language code.
    ''' </summary>
    Friend Module Module_RMEASCircularTaskDialog
        Public Sub Localize_RMEASCircularTaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    Friend Module Module_RMEASFeatureMissingTaskDialog
        Public Sub Localize_RMEASFeatureMissingTaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    Friend Module Module_NotAbleToWriteRMEASFeature
        Public Sub Localize_NotAbleToWriteRMEASFeatureTaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    Friend Module Module_TaskDialog_UnsupportedFeatures
        ''' <summary>
        ''' None of the six Subs in this module touches w, so calling them in any order, or more
        ''' than once, gives the same output.
        ''' </summary>
        Public Sub Localize_TaskDialog_UnsupportedLaserFeatures(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_TaskDialog_UnsupportedTaktilSpaghettiCodedFeatures(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_TaskDialog_UnsupportedStandardPartsFound(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_TaskDialog_UnsupportedBKFeatures(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_TaskDialog_UnsupportedFeaturesForFlipOperation(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
        Public Sub Localize_TaskDialog_DimensionsAboveFeatures(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    Friend Module Module_TaskDialogs
        Public Sub Localize_TaskDialog_OpenIXVIVANIppFileOrFolder(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    Friend Module Module_TaskDialog_IPDDefaults
        Public Sub Localize_TaskDialog(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module

    ''' <summary>
    ''' The module is Friend, so this Sub can be reached only inside this assembly. With its empty
    ''' body it adds nothing to w for any language.
    ''' </summary>
    Friend Module Module_Enumerations
        Public Sub Localize_Enumerations(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
        End Sub
    End Module
End Namespace
