' Stand-in for the WPF toolkit's property-grid attributes (not served by NuGet here), written from its caller:
' 009's UserControl_PCDFlowControl.xaml.vb imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes; 009's objects
' shown in a grid describe themselves with System.ComponentModel's DisplayName, Category and Browsable.

Namespace Xceed.Wpf.Toolkit.PropertyGrid.Attributes

    ''' <summary>
    ''' Marks a property whose value a property grid shows as rows of its own instead of one text.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Class, AllowMultiple:=False)>
    Public Class ExpandableObjectAttribute
        Inherits Attribute

    End Class

End Namespace
