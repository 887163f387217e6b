' Supplies the application's UI strings, grouped by category, for one language chosen at
' construction. Localize is the root object: its parameterized constructor normalizes the language
' code, re-registers itself under the "AppLocalize" application resource when that entry already
' holds a Localize, and then builds one helper per category. Each helper keeps only the language
' code. Most helper properties call m_Res.Read_ResX with that code and a fixed key on every get,
' so the same instance always answers in the language it was built with. Switching languages means
' constructing a new Localize.
Imports System.ComponentModel
Imports Common.Localization.CSVConverterView.Module_Globals
Imports Common.Localization.CSVConverterView.Localize

Namespace ViewModel

  Public Class Localize

#Region "localization"

    ''' <summary>
    ''' Set from the global m_Res in the parameterized constructor. The category helpers call m_Res
    ''' directly, not this field, so assigning the StringRes property does not change any text they
    ''' return.
    ''' </summary>
    Private _StringRes As StringRes
    <EditorBrowsable(EditorBrowsableState.Never)> Protected _Dialog As Localize_Dialog
    ''' <summary>
    ''' DebuggerBrowsable Never only hides these fields in debugger variable windows. The public
    ''' properties below still expose the same objects. All category fields stay Nothing when the
    ''' parameterless constructor is used.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Label As Localize_Label
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _ToolTip As Localize_ToolTip
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _MenuItems As Localize_MenuItems
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Title As Localize_Title
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Activity As Localize_Message
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Buttons As Localize_Buttons
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Text As Localize_Text
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Header As Localize_Header
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Filter As Localize_Filter
    Protected _TaskDialogs As Localize_TaskDialogs
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Validation As Localize_Validation
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Enumeration As Localize_Enumeration
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _MessageBoxLocalize As Localize_MessageBox

    ''' <summary>
    ''' used to get all Labels over the complete Project in dependence of the LanguageCode
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

    End Sub

    ''' <summary>
    ''' Builds a fully populated instance: normalize the code, refresh the application resource, log
    ''' the resolved code, then create every category helper with that same code.
    ''' </summary>
    Sub New(ByVal SelectedLanguage As String)
      ' Used both as the trace prefix and as the caption of the error message box, so failures and
      ' trace lines name the same procedure.
      Dim ProcName As String = $"{NameOf(Localize)} - Sub New()"

      Try

        'global res-file für den aktuellen Thread -> Wird als Property über den MainViewModel an die User-Controls weitergegeben.
        _StringRes = m_Res

        ' Only "de", "cs" and "gb" pass through unchanged; everything else becomes "gb". For
        ' example "en" becomes "gb", "fr" becomes "gb", and "DE" also becomes "gb" because the
        ' comparison is case-sensitive. A Nothing argument compares as an empty string in Visual
        ' Basic and falls into Case Else, so it also ends up as "gb".
        Select Case SelectedLanguage
          Case "en"
            SelectedLanguage = "gb"
          Case "de", "cs", "gb"
            'do nothing - alla ok
          Case Else
            'ansonsten auf GB setzen
            SelectedLanguage = "gb"
        End Select


        '***** Localize ->

        'ACHTUNG!!!
        'workaround - ansonsten werden die Elements im MainWindows nicht geupdated.
        If System.Windows.Application.Current IsNot Nothing Then
          ' TryFindResource returns Nothing instead of throwing when the key is absent, which the
          ' next check relies on.
          Dim resource As Object = System.Windows.Application.Current.TryFindResource("AppLocalize")

          If resource IsNot Nothing Then
            ' The entry is replaced only when "AppLocalize" already exists and holds a Localize.
            ' If the key is missing or holds another type, the resource dictionary is left as it
            ' was.
            If TypeOf resource Is Localize Then
              ' Writing through the Resources indexer replaces the entry under the same key.
              ' Because the new value is Me, the registered object is the one whose category
              ' fields are assigned just below.
              System.Windows.Application.Current.Resources("AppLocalize") = Me
            End If
          End If
        End If

        ' Logged after normalization, so the trace shows the code actually handed to the helpers,
        ' e.g. "gb" for an input of "en".
        Trace.WriteLine($"{ProcName} {NameOf(SelectedLanguage)}={SelectedLanguage}")

        ' Every helper receives the same normalized code. Localize_Header already reads part of
        ' its text inside its own constructor, so m_Res must be usable at this point. If any
        ' constructor here throws, the fields assigned after it stay Nothing.
        _ToolTip = New Localize_ToolTip(SelectedLanguage)
        _Label = New Localize_Label(SelectedLanguage)
        _MenuItems = New Localize_MenuItems(SelectedLanguage)
        _Title = New Localize_Title(SelectedLanguage)
        _Buttons = New Localize_Buttons(SelectedLanguage)
        _Activity = New Localize_Message(SelectedLanguage)
        _Text = New Localize_Text(SelectedLanguage)
        _Header = New Localize_Header(SelectedLanguage)
        _Filter = New Localize_Filter(SelectedLanguage)
        _Dialog = New Localize_Dialog(SelectedLanguage)
        _Enumeration = New Localize_Enumeration(SelectedLanguage)
        _MessageBoxLocalize = New Localize_MessageBox(SelectedLanguage)
        _Validation = New Localize_Validation(SelectedLanguage)
        _TaskDialogs = New Localize_TaskDialogs(SelectedLanguage)

        '<- Localize *****

      Catch ex As Exception
        ' The exception is shown but not rethrown, so the caller still gets an instance, possibly
        ' with some category properties returning Nothing.
        System.Windows.MessageBox.Show(ex.Message, ProcName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
      End Try

    End Sub

    ''' <summary>
    ''' Holds the same StringRes reference as m_Res after parameterized construction and Nothing
    ''' after the parameterless one.
    ''' </summary>
    Public Property StringRes() As StringRes
      Get
        Return Me._StringRes
      End Get
      Set(ByVal value As StringRes)
        Me._StringRes = value
      End Set
    End Property

    ''' <summary>
    ''' The category setters only swap the stored helper. Localize does not implement
    ''' INotifyPropertyChanged, so bindings are not told about a replacement made through these
    ''' setters.
    ''' </summary>
    Public Property Dialog() As Localize_Dialog
      Get
        Return Me._Dialog
      End Get
      Set(ByVal value As Localize_Dialog)
        Me._Dialog = value
      End Set
    End Property

    Public Property Label() As Localize_Label
      Get
        Return Me._Label
      End Get
      Set(ByVal value As Localize_Label)
        Me._Label = value
      End Set
    End Property

    Public Property ToolTip() As Localize_ToolTip
      Get
        Return Me._ToolTip
      End Get
      Set(ByVal value As Localize_ToolTip)
        Me._ToolTip = value
      End Set
    End Property

    Public Property MenuItems() As Localize_MenuItems
      Get
        Return Me._MenuItems
      End Get
      Set(ByVal value As Localize_MenuItems)
        Me._MenuItems = value
      End Set
    End Property

    Public Property Title() As Localize_Title
      Get
        Return Me._Title
      End Get
      Set(ByVal value As Localize_Title)
        Me._Title = value
      End Set
    End Property

    'weil GUI-Member nicht MessageBox heißen dürfen.
    Public Property Activity() As Localize_Message
      Get
        Return Me._Activity
      End Get
      Set(ByVal value As Localize_Message)
        Me._Activity = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the same object as Activity, so assigning Activity also changes what Message
    ''' returns. There is no separate field behind it.
    ''' </summary>
    Public ReadOnly Property Message As Localize_Message
      Get
        Return _Activity
      End Get
    End Property

    Public Property Buttons() As Localize_Buttons
      Get
        Return Me._Buttons
      End Get
      Set(ByVal value As Localize_Buttons)
        Me._Buttons = value
      End Set
    End Property


    Public Property Text() As Localize_Text
      Get
        Return Me._Text
      End Get
      Set(ByVal value As Localize_Text)
        Me._Text = value
      End Set
    End Property

    Public Property Header() As Localize_Header
      Get
        Return Me._Header
      End Get
      Set(ByVal value As Localize_Header)
        Me._Header = value
      End Set
    End Property

    Public Property Filter() As Localize_Filter
      Get
        Return Me._Filter
      End Get
      Set(ByVal value As Localize_Filter)
        Me._Filter = value
      End Set
    End Property

    Public Property TaskDialogs() As Localize_TaskDialogs
      Get
        Return Me._TaskDialogs
      End Get
      Set(ByVal value As Localize_TaskDialogs)
        Me._TaskDialogs = value
      End Set
    End Property

    Public Property Validation() As Localize_Validation
      Get
        Return Me._Validation
      End Get
      Set(ByVal value As Localize_Validation)
        Me._Validation = value
      End Set
    End Property
    Public Property Enumeration() As Localize_Enumeration
      Get
        Return Me._Enumeration
      End Get
      Set(ByVal value As Localize_Enumeration)
        Me._Enumeration = value
      End Set
    End Property
    Public Property MessageBoxLocalize() As Localize_MessageBox
      Get
        Return Me._MessageBoxLocalize
      End Get
      Set(ByVal value As Localize_MessageBox)
        Me._MessageBoxLocalize = value
      End Set
    End Property

#End Region

  End Class

  ''' <summary>
  ''' Each getter reads its "btn_&lt;Name&gt;.Text" key on every access. Nothing is cached, and all
  ''' results depend only on the stored language code and m_Res.
  ''' </summary>
  Public Class Localize_Buttons

#Region "Members"

    Private i_Language As String

#End Region 'Members

#Region "New..."

    ''' <summary>
    ''' The code is stored exactly as passed. Any normalization, such as "en" to "gb", happens only
    ''' in Localize before this is called.
    ''' </summary>
    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage
    End Sub

#End Region 'New...

#Region "Properties"


    ReadOnly Property Cancel() As String
      Get
        ' The key is a string literal, so renaming this property does not change which resource
        ' entry it reads.
        Return m_Res.Read_ResX(i_Language, "btn_Cancel.Text")
      End Get
    End Property

    ReadOnly Property Ok() As String
      Get
        Return m_Res.Read_ResX(i_Language, "btn_Ok.Text")
      End Get
    End Property
    ''' <summary>
    ''' Captionstring for all close Buttons and Closemenuitems
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Close() As String
      Get
        Return m_Res.Read_ResX(i_Language, "btn_Close.Text")
      End Get
    End Property


    ReadOnly Property PrintList() As String
      Get
        Return m_Res.Read_ResX(i_Language, "btn_PrintList.Text")
      End Get
    End Property


#End Region 'Properties

  End Class

  ''' <summary>
  ''' Returns dialog filter and title strings read live. The keys end in ".Filter" or ".Title", and
  ''' two of them share the "IppDmsFileOpen" prefix.
  ''' </summary>
  Public Class Localize_Dialog

#Region "Members"

    Private i_Language As String

#End Region 'Members

#Region "New..."

    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage
    End Sub

#End Region 'New...

#Region "Properties"

    ReadOnly Property XmlFileFilter() As String
      Get
        ' XmlFileFilter and XmlFileTitle read two keys with the same "IppDmsFileOpen" prefix, so
        ' both change together if that prefix is renamed in the resources.
        Return m_Res.Read_ResX(i_Language, "IppDmsFileOpen.Filter")
      End Get
    End Property

    ReadOnly Property SectionCutPrgFileOpenFilter() As String
      Get
        Return m_Res.Read_ResX(i_Language, "SectionCutPrgFileOpenFilter.Filter")
      End Get
    End Property

    ReadOnly Property XmlFileTitle() As String
      Get
        Return m_Res.Read_ResX(i_Language, "IppDmsFileOpen.Title")
      End Get
    End Property

#End Region 'Properties

  End Class

  ''' <summary>
  ''' Display text for enumeration values. The property names do not have to match the keys, e.g.
  ''' ENUM_GROUPINGOPTION_OFF reads "ENUM_FILTER_AUS".
  ''' </summary>
  Public Class Localize_Enumeration

#Region "Members"

    Private i_Language As String

#End Region 'Members

#Region "New..."

    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage
    End Sub

#End Region 'New...

    ''' <summary>
    ''' Liefert den lokalisierten (i_Language) Gruppierungstyp ENUM_GROUPINGOPTION.Off für die Textbox
    '''
    '''  ENUM_GROUPINGOPTION.Off = Filter aus
    ''' </summary>
    Public ReadOnly Property ENUM_GROUPINGOPTION_OFF() As String
      Get
        ' Keys in this class are literals rather than NameOf expressions, so the GROUPINGOPTION
        ' properties can keep their names while pointing at the ENUM_FILTER_* entries.
        Return m_Res.Read_ResX(i_Language, "ENUM_FILTER_AUS")
      End Get
    End Property

    ''' <summary>
    ''' Liefert den lokalisierten (i_Language) Gruppierungstyp ENUM_GROUPINGOPTION.Set für die Textbox
    '''
    '''  ENUM_GROUPINGOPTION.Set = Filtert die Elements im aktuellen CurrentSetName
    ''' </summary>
    Public ReadOnly Property ENUM_GROUPINGOPTION_SET() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_FILTER_SET")
      End Get
    End Property

    ''' <summary>
    ''' Liefert den lokalisierten (i_Language) Gruppierungstyp ENUM_GROUPINGOPTION.File für die Textbox
    '''
    '''  ENUM_GROUPINGOPTION.File = Filtert die Elements einen selektierten NC File
    ''' </summary>
    Public ReadOnly Property ENUM_GROUPINGOPTION_FILE() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_FILTER_DATEI")
      End Get
    End Property

    Public ReadOnly Property ENUM_ESFTYPE_UNKOWN() As String
      Get
        ' The key uses a dot where the property uses an underscore, and its spelling must match
        ' the resource entry character for character.
        Return m_Res.Read_ResX(i_Language, "ENUM_ESFTYPE.UNKOWN")
      End Get
    End Property

    Public ReadOnly Property ENUM_ESFTYPE_HOLE() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_ESFTYPE.HOLE")
      End Get
    End Property

    Public ReadOnly Property ENUM_ESFTYPE_POINT() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_ESFTYPE.POINT")
      End Get
    End Property

    Public ReadOnly Property ENUM_ESFTYPE_CONTOURPOINT() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_ESFTYPE.CONTOURPOINT")
      End Get
    End Property

    Public ReadOnly Property ENUM_ESFTYPE_STANDARDPART() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_ESFTYPE.STANDARDPART")
      End Get
    End Property


    ''' <summary>
    ''' The three WRITE_FEATUREMODE properties follow the same pattern: "ENUM_WRITE_FEATUREMODE."
    ''' plus the value name.
    ''' </summary>
    Public ReadOnly Property ENUM_WRITE_FEATUREMODE_VW_NORM_FEATURE() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_WRITE_FEATUREMODE.VW_NORM_FEATURE")
      End Get
    End Property

    Public ReadOnly Property ENUM_WRITE_FEATUREMODE_ESF_FEATURE() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_WRITE_FEATUREMODE.ESF_FEATURE")
      End Get
    End Property

    Public ReadOnly Property ENUM_WRITE_FEATUREMODE_PCDMIS_FEATURE() As String
      Get
        Return m_Res.Read_ResX(i_Language, "ENUM_WRITE_FEATUREMODE.PCDMIS_FEATURE")
      End Get
    End Property

  End Class


  ''' <summary>
  ''' Holds file-filter text for file dialogs, read live from the "TxtAllFiles.Filter" key.
  ''' </summary>
  Public Class Localize_Filter

#Region "Members"

    Private i_Language As String

#End Region 'Members

#Region "New..."

    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage
    End Sub

#End Region 'New...

#Region "Properties"

    Public ReadOnly Property TxtAllFiles() As String
      Get
        Return m_Res.Read_ResX(i_Language, "TxtAllFiles.Filter")
      End Get
    End Property


#End Region

  End Class


  ''' <summary>
  ''' Mixes two strategies. The Expander and Groupbox texts are read once in the constructor and
  ''' cached in fields, while every other property reads m_Res on each get.
  ''' </summary>
  Public Class Localize_Header

#Region "Members"

    Private i_Language As String
    '*****
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Expander_FeatureDescription As String
    ''' <summary>
    ''' These cached fields are written only in the constructor. Their values stay fixed for the
    ''' lifetime of the instance.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Expander_FeatureAttributes As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Expander_QualityCriteria As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Expander_MeasurementStrategy As String

    '*****

    Protected _Groupbox_SelectProbeFile As String

#End Region 'Members

#Region "New..."

    ''' <summary>
    ''' Keys are built with NameOf, so NameOf(Expander_QualityCriteria) &amp; ".Header" becomes
    ''' "Expander_QualityCriteria.Header". Renaming one of the cached properties therefore also
    ''' changes the resource key it looks up.
    ''' </summary>
    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage

      ' If a read throws, the fields after it keep Nothing. The message box swallows the error,
      ' and Localize's constructor carries on with the next helper.
      Try
        '*****
        _Expander_QualityCriteria = m_Res.Read_ResX(i_Language, NameOf(Expander_QualityCriteria) & ".Header")
        _Expander_FeatureDescription = m_Res.Read_ResX(i_Language, NameOf(Expander_FeatureDescription) & ".Header")
        _Expander_FeatureAttributes = m_Res.Read_ResX(i_Language, NameOf(Expander_FeatureAttributes) & ".Header")
        _Expander_MeasurementStrategy = m_Res.Read_ResX(i_Language, NameOf(Expander_MeasurementStrategy) & ".Header")
        '*****

        _Groupbox_SelectProbeFile = m_Res.Read_ResX(i_Language, NameOf(Groupbox_SelectProbeFile) & ".Header")
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, $"{NameOf(Localize_Header)} - Sub New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
      End Try
    End Sub

#End Region 'New...

#Region "Properties"

    Public ReadOnly Property MissingFeature() As String
      Get
        ' Like the other uncached headers, this is read on each access, so its text follows the
        ' current contents of m_Res.
        Return m_Res.Read_ResX(i_Language, "MissingFeature.Header")
      End Get
    End Property

    Public ReadOnly Property Column_LineNumber() As String
      Get
        ' Appends " #" to the looked-up text. For example, an entry "Line" yields "Line #".
        Return m_Res.Read_ResX(i_Language, NameOf(Column_LineNumber) & ".Header") & " #"
      End Get
    End Property


    Public ReadOnly Property DataGridTemplateColumn_LineNumberHeader() As String
      Get
        ' Shares its key with DataGridTemplateColumn_LineHeader. The only difference is the " #"
        ' suffix added here.
        Return m_Res.Read_ResX(i_Language, "DataGridTemplateColumn_Line.Header") & " #"
      End Get
    End Property

    Public ReadOnly Property DataGridTemplateColumn_LineHeader() As String
      Get
        Return m_Res.Read_ResX(i_Language, "DataGridTemplateColumn_Line.Header")
      End Get
    End Property
    Public ReadOnly Property DataGridTemplateColumn_RPSElementKommentar() As String
      Get
        ' Uses NameOf, so the key is "DataGridTemplateColumn_RPSElementKommentar.Header" and
        ' follows any rename of this property.
        Return m_Res.Read_ResX(i_Language, NameOf(DataGridTemplateColumn_RPSElementKommentar) & ".Header")
      End Get
    End Property

    Public ReadOnly Property DataGridTemplateColumn_DescriptionHeader() As String
      Get
        Return m_Res.Read_ResX(i_Language, "DataGridTemplateColumn_Description.Header")
      End Get
    End Property

    Public ReadOnly Property DataGridTemplateColumn_FeatureHeader() As String
      Get
        Return m_Res.Read_ResX(i_Language, "DataGridTemplateColumn_Feature.Header")
      End Get
    End Property

    Public ReadOnly Property GridViewColumn_Image_Header() As String
      Get
        Return m_Res.Read_ResX(i_Language, "GridViewColumn_Image.Header")
      End Get
    End Property

    Public ReadOnly Property GridViewColumn_Feature_Header() As String
      Get
        Return m_Res.Read_ResX(i_Language, "GridViewColumn_Feature.Header")
      End Get
    End Property

    Public ReadOnly Property GridViewColumn_Reason_Header() As String
      Get
        Return m_Res.Read_ResX(i_Language, "GridViewColumn_Reason.Header")
      End Get
    End Property

    Public ReadOnly Property TabItem_NullVon() As String
      Get
        ' Formatting with "{0}" returns the looked-up text unchanged, and a Nothing result becomes
        ' an empty string.
        Return String.Format("{0}", m_Res.Read_ResX(i_Language, NameOf(TabItem_NullVon) & ".Header"))
      End Get
    End Property

    Public ReadOnly Property TabItem_Fehlern() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(TabItem_Fehlern) & ".Header")
      End Get
    End Property

    Public ReadOnly Property TabItem_ErrorHeader() As String
      Get
        ' The three TabItem_*Header properties drop the "Header" suffix from their property names
        ' when building their literal keys, e.g. "TabItem_Error.Header".
        Return m_Res.Read_ResX(i_Language, "TabItem_Error.Header")
      End Get
    End Property

    Public ReadOnly Property TabItem_WarningHeader() As String
      Get
        Return m_Res.Read_ResX(i_Language, "TabItem_Warning.Header")
      End Get
    End Property

    Public ReadOnly Property TabItem_MessageHeader() As String
      Get
        Return m_Res.Read_ResX(i_Language, "TabItem_Message.Header")
      End Get
    End Property

    Public ReadOnly Property Column_FileName() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(Column_FileName) & ".Header")
      End Get
    End Property

    ReadOnly Property MenuItem_SelectAll() As String
      Get
        ' Lives in the header group because its key ends in ".Header":
        ' "MenuItem_SelectAll.Header".
        Return m_Res.Read_ResX(i_Language, NameOf(MenuItem_SelectAll) & ".Header")
      End Get
    End Property

    Public ReadOnly Property Column_Type() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(Column_Type) & ".Header")
      End Get
    End Property

    Public ReadOnly Property Column_OPRStatement() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(Column_OPRStatement) & ".Header")
      End Get
    End Property

    ''' <summary>
    ''' Returns the value cached by the constructor, or Nothing if that read failed there.
    ''' </summary>
    ReadOnly Property Expander_FeatureDescription() As String
      Get
        Return _Expander_FeatureDescription
      End Get
    End Property

    ReadOnly Property Expander_FeatureAttributes() As String
      Get
        Return _Expander_FeatureAttributes
      End Get
    End Property

    ReadOnly Property Expander_QualityCriteria() As String
      Get
        Return _Expander_QualityCriteria
      End Get
    End Property

    ReadOnly Property Expander_MeasurementStrategy() As String
      Get
        Return _Expander_MeasurementStrategy
      End Get
    End Property

    ReadOnly Property Groupbox_SelectProbeFile() As String
      Get
        ' Cached like the Expander texts. Its key, "Groupbox_SelectProbeFile.Header", comes from
        ' NameOf in the constructor.
        Return _Groupbox_SelectProbeFile
      End Get
    End Property

    Public ReadOnly Property Grouping_SectionCutPlaneNone() As String
      Get
        ' Read live from a literal key, unlike the NameOf-based keys above.
        Return m_Res.Read_ResX(i_Language, "Grouping_SectionCutPlaneNone.Header")
      End Get
    End Property

#End Region 'Properties

  End Class

  ''' <summary>
  ''' Label and content captions read live. Each key is the property name plus ".Text" or
  ''' ".Content".
  ''' </summary>
  Public Class Localize_Label

#Region "Members"

    Private i_Language As String

#End Region 'Members

#Region "New..."

    Public Sub New(ByVal SelectedLanguage As String)
      i_Language = SelectedLanguage
    End Sub

#End Region 'New...

#Region "Properties"

    Public ReadOnly Property Typ() As String
      Get
        ' Appends a colon to the caption. For example, an entry "Type" under "Typ.Text" yields
        ' "Type:". Name below follows the same rule.
        Return m_Res.Read_ResX(i_Language, NameOf(Typ) & ".Text") & ":"
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(Name) & ".Text") & ":"
      End Get
    End Property

    Public ReadOnly Property ElementInMessprogramm() As String
      Get
        ' From here on, keys use the ".Content" suffix and no colon is added.
        Return m_Res.Read_ResX(i_Language, NameOf(ElementInMessprogramm) & ".Content")
      End Get
    End Property
    Public ReadOnly Property ElementInDatei() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(ElementInDatei) & ".Content")
      End Get
    End Property
    Public ReadOnly Property GruppiertNach() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(GruppiertNach) & ".Content")
      End Get
    End Property
    Public ReadOnly Property Filter() As String
      Get
        ' Reads "Filter.Content". This is unrelated to the Localize.Filter property, which returns
        ' a Localize_Filter helper.
        Return m_Res.Read_ResX(i_Language, NameOf(Filter) & ".Content")
      End Get
    End Property
    Public ReadOnly Property Filtername() As String
      Get
        Return m_Res.Read_ResX(i_Language, NameOf(Filtername) & ".Content")
      End Get
    End Property
    Public ReadOnly Property CurrentFilter() As String
      Get
        ' Like the other Content captions, this has no caching, so each binding read performs a
        ' fresh Read_ResX lookup.
        Return m_Res.Read_ResX(i_Language, NameOf(CurrentFilter) & ".Content")
      End Get
    End Property

#End Region 'Properties

  End Class

End Namespace
