' Copies a Setting into a subclass whose Entry and DefaultValues are read-only for grid data
' binding, and shows DefaultValues as one string instead of an array.
Imports System.Security.RightsManagement
Imports System.Windows
Imports PcdmisSettings

''' <summary>
''' This class is used to Wrap the <see cref="Setting" /> class so that it can be used in the datagrid for Databinding
''' </summary>
Public Class SettingWrapper
    Inherits Setting
    Private Const ConstClassName As String = "SettingWrapper"
    '   Fields
    Private ReadOnly _DefaultValues As String

    '   Properties

    Public Sub New(item As Setting)
        Try
            Group = item.Group
            GuidEntry = item.GuidEntry
            MyBase.Entry = item.Entry
            OriginalValue = item.OriginalValue
            MinAllowedValue = item.MinAllowedValue
            MaxAllowedValue = item.MaxAllowedValue
            IsEnabled = item.IsEnabled
            ' The base array is kept, so code that reads the object as a plain Setting still sees
            ' every default value.
            MyBase.DefaultValues = item.DefaultValues
            If (item.DefaultValues IsNot Nothing) Then
                ' String.Join over a one-element array just yields the first default, e.g.
                ' {"5","7"} gives "5"; an empty array gives an empty string, and a source without
                ' defaults leaves the field Nothing.
                _DefaultValues = String.Join(",", New String(0) {(Enumerable.FirstOrDefault(Of String)(MyBase.DefaultValues))})
            End If
            DisplayValue = item.DisplayValue
            AccessLevel = item.AccessLevel
            DataType = item.DataType
            Description = item.Description
            Section = item.Section
            SearchKey = item.SearchKey
            Units = item.Units
        Catch ex As Exception
            Dim sCurrentFunctionName As String = String.Format("{0} - {1}", ConstClassName, "Sub New()")
            MessageBox.Show(ex.Message, sCurrentFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub
    ''' <summary>
    ''' Shadows, not Overrides: the read-only versions apply only when the object is used as a
    ''' SettingWrapper, such as in grid bindings.
    ''' </summary>
    Public Shadows ReadOnly Property Entry() As String
        Get
            Return MyBase.Entry
        End Get
    End Property
    Public Shadows ReadOnly Property DefaultValues() As String
        Get
            Return _DefaultValues
        End Get
    End Property

    ''' <summary>
    ''' The placeholders start at {1}, so the NewLine argument is not printed; each field is padded
    ''' to 20 characters to keep the columns lined up.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format(
        "Entry={1} Section={2} AccessLevel={3}",
        Environment.NewLine,
        Entry.PadRight(20),
        Section.PadRight(20),
        AccessLevel.ToString.PadRight(20)
    )
    End Function
End Class
