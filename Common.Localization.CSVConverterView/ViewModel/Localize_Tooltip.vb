Imports System.ComponentModel
Imports System.Windows
Imports Common.Localization.CSVConverterView.ViewModel

Namespace ViewModel
    ''' <summary>
    ''' View-model of tooltip and hint texts for one language. Texts come from m_Res.Read_ResX in
    ''' two ways. Some are read once in the constructor and kept in fields. All others are read
    ''' again every time their getter runs. The language is fixed when the object is built, so
    ''' showing another language needs a new instance.
    ''' </summary>
    Public Class Localize_ToolTip
        Implements INotifyPropertyChanged
        ''' <summary>
        ''' Holds the language passed to the constructor and is the first argument of every
        ''' Read_ResX call in this class. Nothing else in the class assigns it, so cached fields and
        ''' texts read on demand always use the same language. If the constructor is given Nothing,
        ''' every lookup, cached or not, receives Nothing as its language.
        ''' </summary>
        Private i_Language As String
        ''' <summary>
        ''' Browsable(False) hides the field from property grids. The DebuggerBrowsable(Never)
        ''' fields below are hidden from debugger variable windows instead.
        ''' </summary>
        <Browsable(False)>
        Protected _OpenFeatureDialog As String
        <Browsable(False)>
        Protected _MoveCursorToFeature As String
        ''' <summary>
        ''' Within this class, the constructor is the only code that assigns the ChangeManager
        ''' fields from here down. They are Protected, so a derived class can read them or overwrite
        ''' them, and each one has a read-only property further down that returns it without reading
        ''' the resources again.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Feature As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Dimension As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Alignment As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_NotSupportedFeature As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Nominal As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_FidesCommentIsMissing As String
        ''' <summary>
        ''' The odd spelling in this name and the next is the spelling the property and the resource
        ''' key use too. Keep all three the same when changing any one of them.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_IXVIVANIppFeatureLabelIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_IXVIVANIppFeatureCommentIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Current As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_TheoVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_TargVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_SurfaceVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_TheoSuffix As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_TargSuffix As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_PlaneVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_ReportVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_SlotVector As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_EdgeVector As String
        ''' <summary>
        ''' The two Thickness fields are read one after the other near the end of the constructor,
        ''' so a failure earlier in the read sequence leaves both of them Nothing together.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Thickness As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_ThicknessType As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Nennwert As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_Axis As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_AxisIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_DimensionIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_CommentIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_KFieldIsMissing As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_WrongFeatureIDInTracefieldCommand As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_DimensionIDDoesNotMatch As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_TargCoord As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ChangeManager_RTAxisIsMandatory As String

        ''' <summary>
        ''' Unlike the ChangeManager fields, these two are Private. Code outside this class can
        ''' change them only through their property setters, and those setters raise
        ''' PropertyChanged, so the notification cannot be skipped.
        ''' </summary>
        Private _VerifyAll_MeasurementRoutineWithoutChanges As String
        Private _VerifyAll_MeasurementRoutineHasChanges As String
        ''' <summary>
        ''' Private for the same reason as the two VerifyAll fields above. It changes after
        ''' construction only through the EinlesenMessprogramm setter, which notifies bound
        ''' controls.
        ''' </summary>
        Private _EinlesenMessprogramm As String

        ''' <summary>
        ''' Protected and with no DebuggerBrowsable attribute, so unlike the ChangeManager fields it
        ''' stays visible in debugger variable windows. The QDASKField property returns it
        ''' unchanged.
        ''' </summary>
        Protected _QDASKField As String

        ''' <summary>
        ''' Field initializers run before the constructor body, so this English text is in place
        ''' before the first Read_ResX call. No other field in the class has an initializer, so no
        ''' other cached text has a fallback.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Filter_GruppiereFunktionsmasseMTA As String = "Group MTA Funktionsmasse"

        ''' <summary>
        ''' PropertyChanged is raised only by the setters of
        ''' VerifyAll_MeasurementRoutineWithoutChanges, VerifyAll_MeasurementRoutineHasChanges and
        ''' EinlesenMessprogramm. The read-only properties never raise it, so bound controls pick up
        ''' their text only when the binding is evaluated.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Reads the cached texts for SelectedLanguage. If any read throws, the message box is
        ''' shown and the exception is swallowed. The object is still created, and every field after
        ''' the failing line stays Nothing. The exception is _Filter_GruppiereFunktionsmasseMTA,
        ''' which keeps its English initializer.
        ''' </summary>
        Public Sub New(SelectedLanguage As String)

            ' The reads run in the order written here, not in the order the fields are declared,
            ' and the failure boundary follows this order. For example, if the _ChangeManager_Axis
            ' read throws, the four fields assigned above it keep their texts while Axis and every
            ' field assigned after it stay Nothing.
            Try
                ' This must stay first. Every Read_ResX call below passes i_Language, and so do
                ' the VerifyAll and MeasurementRoutine getters used later on. Set any later and
                ' they would all receive Nothing.
                i_Language = SelectedLanguage
                ' Nennwert is the first cached read. If this call throws, no ChangeManager field,
                ' _QDASKField, _EinlesenMessprogramm or either VerifyAll text gets a value, and
                ' the only text that is set is the English filter initializer.
                _ChangeManager_Nennwert = m_Res.Read_ResX(i_Language, "ChangeManager_Nennwert.ToolTip")
                _ChangeManager_AxisIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_AxisIsMissing.ToolTip")
                _ChangeManager_DimensionIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_DimensionIsMissing.ToolTip")
                _ChangeManager_CommentIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_CommentIsMissing.ToolTip")
                ' PadRight(15) makes the text at least 15 characters long by adding trailing
                ' spaces, and leaves longer texts unchanged. A 4-character text becomes 4
                ' characters plus 11 spaces. Code that trims or compares this value will see those
                ' spaces.
                _ChangeManager_Axis = m_Res.Read_ResX(i_Language, "ChangeManager_Axis.ToolTip").PadRight(15)
                ' The four "missing" texts are read as a block together with the ID-mismatch and
                ' target texts. None of them is padded, so callers get the resource text exactly
                ' as Read_ResX returns it.
                _ChangeManager_KFieldIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_KFieldIsMissing.ToolTip")
                _ChangeManager_WrongFeatureIDInTracefieldCommand = m_Res.Read_ResX(i_Language, "ChangeManager_WrongFeatureIDInTracefieldCommand.ToolTip")
                _ChangeManager_DimensionIDDoesNotMatch = m_Res.Read_ResX(i_Language, "ChangeManager_DimensionIDDoesNotMatch.ToolTip")
                _ChangeManager_TargCoord = m_Res.Read_ResX(i_Language, "ChangeManager_TargCoord.ToolTip")
                _ChangeManager_RTAxisIsMandatory = m_Res.Read_ResX(i_Language, "ChangeManager_RTAxisIsMandatory.ToolTip")
                ' From here on, reads follow roughly the order the fields are declared in,
                ' starting with the Feature text.
                _ChangeManager_Feature = m_Res.Read_ResX(i_Language, "ChangeManager_Feature.ToolTip")
                ' Padded to 15 characters the same way as _ChangeManager_Axis. These two are the
                ' only cached texts that get padding.
                _ChangeManager_Dimension = m_Res.Read_ResX(i_Language, "ChangeManager_Dimension.ToolTip").PadRight(15)
                _ChangeManager_Alignment = m_Res.Read_ResX(i_Language, "ChangeManager_Alignment.ToolTip")
                ' Read from the resources like its neighbours. Its property further down returns
                ' this stored value, not a fresh read.
                _ChangeManager_NotSupportedFeature = m_Res.Read_ResX(i_Language, "ChangeManager_NotSupportedFeature.ToolTip")
                _ChangeManager_Nominal = m_Res.Read_ResX(i_Language, "ChangeManager_Nominal.ToolTip")
                _ChangeManager_FidesCommentIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_FidesCommentIsMissing.ToolTip")
                _ChangeManager_IXVIVANIppFeatureLabelIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_IXVIVANIppFeatureLabelIsMissing.ToolTip")
                _ChangeManager_IXVIVANIppFeatureCommentIsMissing = m_Res.Read_ResX(i_Language, "ChangeManager_IXVIVANIppFeatureCommentIsMissing.ToolTip")
                _ChangeManager_Current = m_Res.Read_ResX(i_Language, "ChangeManager_Current.ToolTip")
                ' The vector texts are cached one by one. Each has its own key and its own field,
                ' so a missing key affects only the field it belongs to, unless the read throws
                ' and stops the rest of the sequence.
                _ChangeManager_TheoVector = m_Res.Read_ResX(i_Language, "ChangeManager_TheoVector.ToolTip")
                _ChangeManager_TargVector = m_Res.Read_ResX(i_Language, "ChangeManager_TargVector.ToolTip")
                _ChangeManager_PlaneVector = m_Res.Read_ResX(i_Language, "ChangeManager_PlaneVector.ToolTip")
                _ChangeManager_ReportVector = m_Res.Read_ResX(i_Language, "ChangeManager_ReportVector.ToolTip")
                _ChangeManager_SlotVector = m_Res.Read_ResX(i_Language, "ChangeManager_SlotVector.ToolTip")
                ' The resource key is ChangeManager_KantenVector, not ChangeManager_EdgeVector. A
                ' rename must follow the key in the resource files, not the field name.
                _ChangeManager_EdgeVector = m_Res.Read_ResX(i_Language, "ChangeManager_KantenVector.ToolTip")
                _ChangeManager_SurfaceVector = m_Res.Read_ResX(i_Language, "ChangeManager_SurfaceVector.ToolTip")
                ' ThicknessType is a separate key from Thickness. A text in one does not fill in
                ' the other.
                _ChangeManager_Thickness = m_Res.Read_ResX(i_Language, "ChangeManager_Thickness.ToolTip")
                _ChangeManager_ThicknessType = m_Res.Read_ResX(i_Language, "ChangeManager_ThicknessType.ToolTip")
                ' The two suffix texts are the last ChangeManager reads. A failure in any read
                ' above leaves both of them Nothing.
                _ChangeManager_TheoSuffix = m_Res.Read_ResX(i_Language, "ChangeManager_TheoSuffix.ToolTip")
                _ChangeManager_TargSuffix = m_Res.Read_ResX(i_Language, "ChangeManager_TargSuffix.ToolTip")
                ' The only cached text outside the ChangeManager and filter groups that is read in
                ' this block. Its getter is declared As String and just returns this field.
                _QDASKField = m_Res.Read_ResX(i_Language, "QDASKField.ToolTip")
                ' If the constructor throws before reaching this line, the field keeps its English
                ' initializer.
                _Filter_GruppiereFunktionsmasseMTA = m_Res.Read_ResX(i_Language, "Filter_GruppiereFunktionsmasseMTA.ToolTip")

                _OpenFeatureDialog = m_Res.Read_ResX(i_Language, "Filter_GruppiereFunktionsmasseMTA.ToolTip")
                _MoveCursorToFeature = m_Res.Read_ResX(i_Language, "Filter_GruppiereFunktionsmasseMTA.ToolTip")

                ' The field is assigned directly and the setter is not used. No handler can be
                ' attached while the constructor is still running, so raising PropertyChanged here
                ' could not reach anyone anyway.
                _EinlesenMessprogramm = m_Res.Read_ResX(i_Language, "EinlesenMessprogramm.ToolTip")

                ' Built through the VerifyAll and MeasurementRoutineWithoutChanges getters, so
                ' each call reads the resources again. The result is two lines with the second in
                ' parentheses: texts "A" and "B" give "A", a line break ("\r\n" on Windows), then
                ' "(B)". The field is assigned directly, so no PropertyChanged is raised here.
                _VerifyAll_MeasurementRoutineWithoutChanges = $"{VerifyAll}{Environment.NewLine}({MeasurementRoutineWithoutChanges})"
                ' Same layout as the line above, but with the MeasurementRoutineHasChanges text on
                ' the second line.
                _VerifyAll_MeasurementRoutineHasChanges = $"{VerifyAll}{Environment.NewLine}({MeasurementRoutineHasChanges})"

            Catch ex As Exception
                ' The caption names this constructor so the source of the error can be told apart
                ' from other message boxes.
                System.Windows.MessageBox.Show(ex.Message, "Localize_ToolTip - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Read on every access, and the key ends in ".ToolTipText" rather than ".ToolTip". Keys
        ''' must match the resource name exactly, suffix included.
        ''' </summary>
        Public ReadOnly Property OpenFeatureDialog() As String
            Get
                Return m_Res.Read_ResX(i_Language, "OpenFeatureDialog.ToolTipText")
            End Get
        End Property
        ''' <summary>
        ''' Uses the ".ToolTipText" suffix, like OpenFeatureDialog above. A key with ".ToolTip"
        ''' would name a different resource entry.
        ''' </summary>
        Public ReadOnly Property MoveCursorToFeature() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MoveCursorToFeature.ToolTipText")
            End Get
        End Property
        ''' <summary>
        ''' The resource key carries a "Button_" prefix that the property name does not have.
        ''' Bindings use the property name, while the resource files are matched by the full key.
        ''' </summary>
        Public ReadOnly Property NormteilHinzufügen As String
            Get
                ' The " ..." (space and three dots) is added in code. If the resource text already
                ' ends with dots, they will appear twice.
                Return m_Res.Read_ResX(i_Language, "Button_NormteilHinzufügen.ToolTip") & " ..."
            End Get
        End Property
        ''' <summary>
        ''' In Visual Basic, the &amp; operator treats a Nothing string as empty. If Read_ResX
        ''' returns Nothing here, the result is " ..." and not Nothing.
        ''' </summary>
        Public ReadOnly Property NormteilBearbeiten As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_NormteilBearbeiten.ToolTip") & " ..."
            End Get
        End Property
        ''' <summary>
        ''' Returns the resource text unchanged, with no " ..." suffix, unlike NormteilHinzufügen
        ''' and NormteilBearbeiten.
        ''' </summary>
        Public ReadOnly Property NormteilEntfernen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_NormteilEntfernen.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Plain lookup with no suffix. Every access reads the resources again, so a text changed
        ''' in the resource store shows up the next time this getter runs.
        ''' </summary>
        Public ReadOnly Property NormteileSpeichern As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_NormteileSpeichern.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The filter button tooltips from here down all use keys in the form "Button_" plus the
        ''' property name plus ".ToolTip". A new filter button can follow the same pattern.
        ''' </summary>
        Public ReadOnly Property FilterSpeichern As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterSpeichern.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The property name and the key differ only by the "Button_" prefix. Renaming one without
        ''' the other breaks either the binding or the lookup.
        ''' </summary>
        Public ReadOnly Property FilterStatementHinzufügen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterStatementHinzufügen.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FilterGruppeMitStatementsHinzufügen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterGruppeMitStatementsHinzufügen.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Removes a single condition, while the next property is for a whole group. The two keys
        ''' are separate, so their texts can differ.
        ''' </summary>
        Public ReadOnly Property FilterBedingungEntfernen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterBedingungEntfernen.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FilterGruppeMitStatementsEntfernen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterGruppeMitStatementsEntfernen.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FilterApply As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterApply.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The property and the key share the same spelling, "Enfernen". Both the binding path and
        ''' the resource name have to use it exactly.
        ''' </summary>
        Public ReadOnly Property FilterAlleEnfernen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterAlleEnfernen.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Read fresh on each access, like the other filter button texts. No value is kept between
        ''' calls.
        ''' </summary>
        Public ReadOnly Property FilterOpenFolder As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_FilterOpenFolder.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' A separate key from NormteileSpeichern, so the "save as standard" text can differ from
        ''' the plain save text.
        ''' </summary>
        Public ReadOnly Property NormteileSpeichernAlsStandard As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_NormteileSpeichernAlsStandard.ToolTip")
            End Get
        End Property
        Public ReadOnly Property NormteileLaden As String
            Get
                ' The same " ..." suffix as NormteilHinzufügen and NormteilBearbeiten.
                Return m_Res.Read_ResX(i_Language, "Button_NormteileLaden.ToolTip") & " ..."
            End Get
        End Property
        ''' <summary>
        ''' Both the property name and the key contain "Ü", so a binding path must use that exact
        ''' character.
        ''' </summary>
        Public ReadOnly Property CSVElementeÜberprüfen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_CSVElementeÜberprüfen.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The cached getters from here on return the value fixed in the constructor. Each returns
        ''' Nothing if the constructor failed before its read.
        ''' </summary>
        Public ReadOnly Property ChangeManager_Feature As String
            Get
                Return _ChangeManager_Feature
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Dimension As String
            Get
                ' Returns the value padded in the constructor. A 9-character resource text comes
                ' back as 15 characters with 6 trailing spaces, and a 20-character text comes back
                ' unchanged.
                Return _ChangeManager_Dimension
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Alignment As String
            Get
                Return _ChangeManager_Alignment
            End Get
        End Property
        Public ReadOnly Property ChangeManager_NotSupportedFeature As String
            Get
                ' Returns the stored text. Because the constructor reads it after Alignment, a
                ' failure on the Alignment read leaves this Nothing as well.
                Return _ChangeManager_NotSupportedFeature
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Nominal As String
            Get
                Return _ChangeManager_Nominal
            End Get
        End Property
        Public ReadOnly Property ChangeManager_FidesCommentIsMissing As String
            Get
                ' Returns whatever was stored at construction. Nothing if the constructor stopped
                ' before reaching this read.
                Return _ChangeManager_FidesCommentIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_IXVIVANIppFeatureLabelIsMissing As String
            Get
                Return _ChangeManager_IXVIVANIppFeatureLabelIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_IXVIVANIppFeatureCommentIsMissing As String
            Get
                ' Paired with the label text above. Both are read one after the other in the
                ' constructor, so they are usually both set or both Nothing.
                Return _ChangeManager_IXVIVANIppFeatureCommentIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Current As String
            Get
                Return _ChangeManager_Current
            End Get
        End Property
        Public ReadOnly Property ChangeManager_TheoVector As String
            Get
                ' The Theo and Targ vector texts are separate fields with separate keys. The same
                ' holds for the two suffix texts further down.
                Return _ChangeManager_TheoVector
            End Get
        End Property

        Public ReadOnly Property ChangeManager_TargVector As String
            Get
                Return _ChangeManager_TargVector
            End Get
        End Property
        Public ReadOnly Property ChangeManager_SurfaceVector As String
            Get
                Return _ChangeManager_SurfaceVector
            End Get
        End Property
        Public ReadOnly Property ChangeManager_TheoSuffix As String
            Get
                ' Returns the cached suffix text with no padding. Any spacing between this suffix
                ' and other text has to come from the resource itself or from the caller.
                Return _ChangeManager_TheoSuffix
            End Get
        End Property

        Public ReadOnly Property ChangeManager_TargSuffix As String
            Get
                Return _ChangeManager_TargSuffix
            End Get
        End Property

        Public ReadOnly Property ChangeManager_PlaneVector As String
            Get
                ' Cached like the other vector texts. Repeated reads of this property never call
                ' Read_ResX.
                Return _ChangeManager_PlaneVector
            End Get
        End Property
        Public ReadOnly Property ChangeManager_ReportVector As String
            Get
                Return _ChangeManager_ReportVector
            End Get
        End Property
        Public ReadOnly Property ChangeManager_SlotVector As String
            Get
                Return _ChangeManager_SlotVector
            End Get
        End Property

        Public ReadOnly Property ChangeManager_EdgeVector As String
            Get
                ' Returns the value stored under the field name shown here. The property and the
                ' field share the name EdgeVector.
                Return _ChangeManager_EdgeVector
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Thickness As String
            Get
                ' Not padded. Of the cached texts, only Axis and Dimension are padded.
                Return _ChangeManager_Thickness
            End Get
        End Property
        Public ReadOnly Property ChangeManager_ThicknessType As String
            Get
                Return _ChangeManager_ThicknessType
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Nennwert As String
            Get
                ' Because this is the first cached read in the constructor, a Nothing here while
                ' the constructor showed its message box means every cached getter in this class
                ' returns Nothing, except Filter_GruppiereFunktionsmasseMTA.
                Return _ChangeManager_Nennwert
            End Get
        End Property
        Public ReadOnly Property ChangeManager_Axis As String
            Get
                ' Returns the text padded to at least 15 characters. A caller that compares it
                ' with an unpadded resource text has to trim it first, or the comparison fails on
                ' the trailing spaces.
                Return _ChangeManager_Axis
            End Get
        End Property
        Public ReadOnly Property ChangeManager_AxisIsMissing As String
            Get
                Return _ChangeManager_AxisIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_DimensionIsMissing As String
            Get
                ' The Dimension "missing" text is a separate field from the padded Dimension text.
                ' It is stored as Read_ResX returned it, with no padding.
                Return _ChangeManager_DimensionIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_CommentIsMissing As String
            Get
                Return _ChangeManager_CommentIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_KFieldIsMissing As String
            Get
                Return _ChangeManager_KFieldIsMissing
            End Get
        End Property
        Public ReadOnly Property ChangeManager_WrongFeatureIDInTracefieldCommand As String
            Get
                ' Cached at construction like the rest of this group. A change to the resource
                ' after the object is built does not reach this getter.
                Return _ChangeManager_WrongFeatureIDInTracefieldCommand
            End Get
        End Property
        Public ReadOnly Property ChangeManager_DimensionIDDoesNotMatch As String
            Get
                Return _ChangeManager_DimensionIDDoesNotMatch
            End Get
        End Property
        Public ReadOnly Property ChangeManager_TargCoord As String
            Get
                Return _ChangeManager_TargCoord
            End Get
        End Property
        Public ReadOnly Property ChangeManager_RTAxisIsMandatory As String
            Get
                ' The last cached getter in this group. Its field is assigned between the
                ' TargCoord and Feature reads in the constructor.
                Return _ChangeManager_RTAxisIsMandatory
            End Get
        End Property

        ''' <summary>
        ''' Reads a column header text (".ColumnHeader"), not a tooltip.
        ''' </summary>
        Public ReadOnly Property IndexInPP_ColumnHeader As String
            Get
                Return m_Res.Read_ResX(i_Language, "IndexInPP.ColumnHeader")
            End Get
        End Property

        Public ReadOnly Property IndexInPP_Tooltip As String
            Get
                ' Uses the same base name as IndexInPP_ColumnHeader. The ".ToolTip" suffix picks
                ' the tooltip text instead of the header text.
                Return m_Res.Read_ResX(i_Language, "IndexInPP.ToolTip")
            End Get
        End Property
        Public ReadOnly Property IndexInCSV_Tooltip As String
            Get
                ' A separate key from the IndexInPP texts, so each index column can carry its own
                ' tooltip.
                Return m_Res.Read_ResX(i_Language, "IndexInCSV.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FeatureID_Tooltip As String
            Get
                Return m_Res.Read_ResX(i_Language, "FeatureID.ToolTip")
            End Get
        End Property
        Public ReadOnly Property IndexInMarkedItems As String
            Get
                ' The property name has no "_Tooltip" suffix, unlike the index properties above,
                ' but the key still ends in ".ToolTip".
                Return m_Res.Read_ResX(i_Language, "IndexInMarkedItems.ToolTip")
            End Get
        End Property
        Public ReadOnly Property IndexInSelectedItems As String
            Get
                Return m_Res.Read_ResX(i_Language, "IndexInSelectedItems.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FeatureType_Tooltip As String
            Get
                ' The key is the property name without "_Tooltip", plus ".ToolTip".
                Return m_Res.Read_ResX(i_Language, "FeatureType.ToolTip")
            End Get
        End Property
        Public ReadOnly Property IsMarkedToWrite As String
            Get
                Return m_Res.Read_ResX(i_Language, "IsMarkedToWrite.ToolTip")
            End Get
        End Property
        Public ReadOnly Property IsMarkedToMap As String
            Get
                Return m_Res.Read_ResX(i_Language, "IsMarkedToMap.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The property and the key share the spelling "IsReadyToByMarkedToMap". A binding has to
        ''' use it exactly.
        ''' </summary>
        Public ReadOnly Property IsReadyToByMarkedToMap As String
            Get
                Return m_Res.Read_ResX(i_Language, "IsReadyToByMarkedToMap.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Each axis has its own key, so the X, Y and Z tooltips can be worded differently. All
        ''' three are read fresh on every access.
        ''' </summary>
        Public ReadOnly Property X_Coordinate As String
            Get
                Return m_Res.Read_ResX(i_Language, "X_Coordinate.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Y_Coordinate As String
            Get
                Return m_Res.Read_ResX(i_Language, "Y_Coordinate.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Z_Coordinate As String
            Get
                Return m_Res.Read_ResX(i_Language, "Z_Coordinate.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The four Ausrichtungen texts share the key prefix "Ausrichtungen" and are looked up
        ''' independently.
        ''' </summary>
        Public ReadOnly Property AusrichtungenTerminatingConditions As String
            Get
                Return m_Res.Read_ResX(i_Language, "AusrichtungenTerminatingConditions.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AusrichtungenIterations As String
            Get
                Return m_Res.Read_ResX(i_Language, "AusrichtungenIterations.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AusrichtungenTypeOfAlignment As String
            Get
                Return m_Res.Read_ResX(i_Language, "AusrichtungenTypeOfAlignment.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AusrichtungenNumberOfReferencedFeatures As String
            Get
                Return m_Res.Read_ResX(i_Language, "AusrichtungenNumberOfReferencedFeatures.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The key contains "Feature" and ends in ".ToolTipText", while the property name has
        ''' neither. A rename must follow the key in the resource files.
        ''' </summary>
        Public ReadOnly Property AutoMappenByCoordinates() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_AutoMappenFeatureByCoordinates.ToolTipText")
            End Get
        End Property
        ''' <summary>
        ''' Also uses the ".ToolTipText" suffix instead of ".ToolTip".
        ''' </summary>
        Public ReadOnly Property UpdatePPWithMappedFeatures() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_UpdatePPWithMappedFeatures.ToolTipText")
            End Get
        End Property
        Public ReadOnly Property NumberOfReferencedByFeatures_Tooltip As String
            Get
                Return m_Res.Read_ResX(i_Language, "NumberOfReferencedByFeatures.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The key is the property name without "_ToolTip", plus ".ToolTip".
        ''' </summary>
        Public ReadOnly Property ButtonReset_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ButtonReset.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The property name and the key are unrelated in form. The text comes from
        ''' "TextBox_TOL.ToolTip", so a rename on either side must keep this mapping.
        ''' </summary>
        Public ReadOnly Property ToleranzBezeichnung() As String
            Get
                Return m_Res.Read_ResX(i_Language, "TextBox_TOL.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CSVDateiEinlesen() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_CSVDateiEinlesen.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' A menu item key ("MenuItem_" prefix), unlike the "Button_" keys around it.
        ''' </summary>
        Public ReadOnly Property DeleteAllStructurLabels() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_DeleteAllStructurLabels.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Also a "MenuItem_" key. The property name drops that prefix.
        ''' </summary>
        Public ReadOnly Property AddWorkplaneToMEASCIRCLECommands() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_AddWorkplaneToMEASCIRCLECommands.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AddGroupCommands() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_AddGroupCommands.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeleteAllGroupCommands() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_DeleteAllGroupCommands.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Expand and collapse use two separate keys, so each direction has its own text.
        ''' </summary>
        Public ReadOnly Property ExpandAllGroupCommands() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_ExpandAllGroupCommands.ToolTip")
            End Get
        End Property

        Public ReadOnly Property CollapseAllGroupCommands() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_CollapseAllGroupCommands.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AnzeigemodusKommentare() As String
            Get
                Return m_Res.Read_ResX(i_Language, "AnzeigemodusKommentare.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The "Ein" and "Aus" texts are separate properties with separate keys. Choosing which one
        ''' to show is left to the binding or the caller.
        ''' </summary>
        Public ReadOnly Property KommentareInVollbildAnzeigenEin() As String
            Get
                Return m_Res.Read_ResX(i_Language, "KommentareInVollbildAnzeigenEin.ToolTip")
            End Get
        End Property

        Public ReadOnly Property KommentareInVollbildAnzeigenAus() As String
            Get
                Return m_Res.Read_ResX(i_Language, "KommentareInVollbildAnzeigenAus.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Read fresh on every access, like the other button tooltips.
        ''' </summary>
        Public ReadOnly Property AutomationImportToPCD() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_AutomationImportToPCD.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SelectByLikeOperator() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_SelectByLikeOperator.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Plain ".ToolTip" key, unlike VerifyAll below, which reads a ".ToolTipText" key.
        ''' </summary>
        Public ReadOnly Property VerifyTheSelectedFeatures() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_VerifyTheSelectedFeatures.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Also called by the constructor to build both VerifyAll_* texts. A change to this key
        ''' changes those texts for new instances.
        ''' </summary>
        Public ReadOnly Property VerifyAll() As String
            Get
                ' This read ends in ".ToolTipText". The constructor calls this getter twice, once
                ' for each VerifyAll_* text, so each construction makes two reads of this key.
                Return m_Res.Read_ResX(i_Language, "Button_VerifyAll.ToolTipText")
            End Get

        End Property

        ''' <summary>
        ''' Starts with the two-line text built in the constructor. A set replaces the whole text
        ''' and raises PropertyChanged, so bound tooltips refresh. The name passed must match the
        ''' property name exactly, or WPF will not update the binding.
        ''' </summary>
        Public Property VerifyAll_MeasurementRoutineWithoutChanges() As String
            Get
                ' Returns Nothing if the constructor failed before its last assignment, and after
                ' that whatever the setter last stored.
                Return _VerifyAll_MeasurementRoutineWithoutChanges
            End Get
            Set(value As String)
                ' The field is set before the notification so that any handler that reads the
                ' property back in response gets the new value.
                _VerifyAll_MeasurementRoutineWithoutChanges = value
                ' The string passed here is the property name as written. Renaming the property
                ' without changing this string makes listeners react to a name that no longer
                ' exists.
                OnPropertyChanged("VerifyAll_MeasurementRoutineWithoutChanges")
            End Set
        End Property

        ''' <summary>
        ''' Works the same way as VerifyAll_MeasurementRoutineWithoutChanges, but for the
        ''' has-changes text.
        ''' </summary>
        Public Property VerifyAll_MeasurementRoutineHasChanges() As String
            Get
                ' Same rules as the getter above: the constructor's two-line text, or the value
                ' the setter last stored.
                Return _VerifyAll_MeasurementRoutineHasChanges
            End Get
            Set(value As String)
                ' Assigned before the notification for the same reason as in the WithoutChanges
                ' setter.
                _VerifyAll_MeasurementRoutineHasChanges = value
                OnPropertyChanged("VerifyAll_MeasurementRoutineHasChanges")
            End Set
        End Property

        Public ReadOnly Property VerifySectionCutPlanes() As String
            Get
                ' This reads Button_ÜberprüfenAller.ToolTipText, not Button_VerifyAll. The two
                ' texts are joined by one space, so "A" and "B" give "A B".
                Return m_Res.Read_ResX(i_Language, "Button_ÜberprüfenAller.ToolTipText") & " " & m_Res.Read_ResX(i_Language, "MenuItem_SectionCutPlanes.Header")
            End Get
        End Property
        ''' <summary>
        ''' Verify and Update use separate keys, so they can show different texts.
        ''' </summary>
        Public ReadOnly Property ChangeManagerVerify() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_ChangeManagerVerify.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ChangeManagerUpdate() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_ChangeManagerUpdate.ToolTip")
            End Get
        End Property


        Public ReadOnly Property SelectStandardPart() As String
            Get
                ' "..." is appended with no leading space, unlike the " ..." used for the Normteil
                ' texts.
                Return m_Res.Read_ResX(i_Language, "Button_SelectStandardPart.ToolTip") & "..."
            End Get
        End Property
        ''' <summary>
        ''' This key is for the combo box itself. The items below have their own "ComboBoxItem_"
        ''' keys.
        ''' </summary>
        Public ReadOnly Property ShowByCarSide As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBox_ShowByCarSide.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Each combo box item has its own tooltip key, so an item's text can change without
        ''' affecting the others.
        ''' </summary>
        Public ReadOnly Property ShowBothCarSides As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowBothCarSides.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowLeftCarSide As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowLeftCarSide.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowRightCarSide As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowRightCarSide.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowCenterCarSide As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowCenterCarSide.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowUniqueFeatures As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowUniqueFeatures.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The type three and type four items are separate keys like the other items.
        ''' </summary>
        Public ReadOnly Property ShowTypeThreeFeatures As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowTypeThreeFeatures.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowTypeFourFeatures As String
            Get
                Return m_Res.Read_ResX(i_Language, "ComboBoxItem_ShowTypeFourFeatures.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ButtonShowErrorWarningMessageFeatureOnFeaturesPane As String
            Get
                ' A long "Button_" key that matches the property name after the prefix is removed.
                Return m_Res.Read_ResX(i_Language, "Button_ShowErrorWarningMessageFeatureOnFeaturesPane.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ButtonClearAllFilters As String
            Get
                Return m_Res.Read_ResX(i_Language, "Button_ClearAllFilters.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The export tooltips from here down use keys with no type prefix: the property name plus
        ''' ".ToolTip".
        ''' </summary>
        Public ReadOnly Property ExportToIP As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToIP.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ExportToIXVIVANIpp As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToIXVIVANIpp.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ExportToDCA3Plus As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToDCA3Plus.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ExportToCoreView As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToCoreView.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The import texts follow the same key pattern as the export texts above.
        ''' </summary>
        Public ReadOnly Property ImportXYZFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "ImportXYZFile.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ImportBFCFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "ImportBFCFile.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Each comparison variant has its own key, so the three texts can describe different
        ''' inputs.
        ''' </summary>
        Public ReadOnly Property CompareTwoInspectionFiles As String
            Get
                Return m_Res.Read_ResX(i_Language, "CompareTwoInspectionFiles.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CompareTwoExternalInspectionFiles As String
            Get
                Return m_Res.Read_ResX(i_Language, "CompareTwoExternalInspectionFiles.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CompareInternalWithExternalInspectionFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "CompareInternalWithExternalInspectionFile.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The key uses the plural "Files" while the property name says "File". A rename must keep
        ''' the key as it is in the resource files.
        ''' </summary>
        Public ReadOnly Property ExportToXYZFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToXYZFiles.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ExportToCSVFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToCSVFile.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The "Zeige" tooltips all use the property name plus ".ToolTip" as their key.
        ''' </summary>
        Public ReadOnly Property ZeigeESFs As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeESFs.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ZeigeMessprogramm As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeMessprogramm.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ZeigeLayerbitFilter As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeLayerbitFilter.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ZeigeSchnittebenen As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeSchnittebenen.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ZeigeProductStructure As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeProductStructure.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Read fresh on each access. No value is cached.
        ''' </summary>
        Public ReadOnly Property OpenLogfile As String
            Get
                Return m_Res.Read_ResX(i_Language, "OpenLogfile.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ZeigeNormteile As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeNormteile.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ZeigeSortedLists As String
            Get
                Return m_Res.Read_ResX(i_Language, "ZeigeSortedLists.ToolTip")
            End Get
        End Property
        Public ReadOnly Property MarkByColor() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MarkByColor.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The key is the property name plus ".ToolTip", underscore included.
        ''' </summary>
        Public ReadOnly Property IPD_Datei As String
            Get
                Return m_Res.Read_ResX(i_Language, "IPD_Datei.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Normteil_Datei As String
            Get
                Return m_Res.Read_ResX(i_Language, "Normteil_Datei.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' The property says "Normteile" while the key says "Normteil". The resource is found by
        ''' the key as written here.
        ''' </summary>
        Public ReadOnly Property Normteile_StandardDatei As String
            Get
                Return m_Res.Read_ResX(i_Language, "Normteil_StandardDatei.ToolTip")
            End Get
        End Property

        Public ReadOnly Property Tasterdatei As String
            Get
                Return m_Res.Read_ResX(i_Language, "Tasterdatei.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SearchFeature As String
            Get
                ' Search by feature and search on comments use two separate keys.
                Return m_Res.Read_ResX(i_Language, "SearchFeature.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SearchOnComments As String
            Get
                Return m_Res.Read_ResX(i_Language, "SearchOnComments.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Starts as the resource text read in the constructor. After that, only the setter changes
        ''' it, and the setter raises PropertyChanged.
        ''' </summary>
        Public Property EinlesenMessprogramm As String
            Get
                ' Returns Nothing if the constructor failed before reading this text.
                Return _EinlesenMessprogramm
            End Get
            Set(value As String)
                ' Stored before notifying, so a handler that re-reads the property sees the new
                ' text.
                _EinlesenMessprogramm = value
                ' The name passed has to match this property's name for bound controls to refresh.
                OnPropertyChanged("EinlesenMessprogramm")
            End Set
        End Property

        Public ReadOnly Property AnzeigenDerAngehängtenMessprogramme() As String
            Get
                Return m_Res.Read_ResX(i_Language, "AnzeigenDerAngehängtenMessprogramme.ToolTip")
            End Get
        End Property

        Public ReadOnly Property EinlesenESFAusMessprogramm() As String
            Get
                Return m_Res.Read_ResX(i_Language, "EinlesenESFAusMessprogramm.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Read fresh on every access, like the other CAD-related texts in this group.
        ''' </summary>
        Public ReadOnly Property AbgleichESFMitCAD() As String
            Get
                Return m_Res.Read_ResX(i_Language, "AbgleichESFMitCAD.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CADInfo() As String
            Get
                Return m_Res.Read_ResX(i_Language, "CADInfo.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' A separate key from CADInfo, so the two CAD info texts can differ.
        ''' </summary>
        Public ReadOnly Property CADInfoPlungedHole() As String
            Get
                Return m_Res.Read_ResX(i_Language, "CADInfoPlungedHole.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AktualisiereESFMitCAD() As String
            Get
                Return m_Res.Read_ResX(i_Language, "AktualisiereESFMitCAD.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ShowESFMatchCAD() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ShowESFMatchCAD.ToolTip")
            End Get
        End Property
        Public ReadOnly Property WriteCSVFile As String
            Get
                Return m_Res.Read_ResX(i_Language, "WriteCSVFile.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Removing sets and creating sets use separate keys. Only CreateSets appends "...".
        ''' </summary>
        Public ReadOnly Property RemoveAllSets() As String
            Get
                Return m_Res.Read_ResX(i_Language, "RemoveAllSets.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CreateSets() As String
            Get
                ' "..." with no leading space, as in SelectStandardPart.
                Return m_Res.Read_ResX(i_Language, "CreateSets.ToolTip") & "..."
            End Get
        End Property
        ''' <summary>
        ''' The key spells "Fum" in mixed case while the property uses "FUM". The key is passed to
        ''' Read_ResX exactly as written here.
        ''' </summary>
        Public ReadOnly Property ExportToFUMFile() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ExportToFumFile.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' With no As clause, this property and the untyped ones after it are declared as Object.
        ''' They still return the string that Read_ResX gives.
        ''' </summary>
        Public ReadOnly Property WritePOVectorPoints
            Get
                Return m_Res.Read_ResX(i_Language, "WritePOVectorPoints.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Because this property is typed Object, code that assigns it to a String variable under
        ''' Option Strict On needs an explicit conversion.
        ''' </summary>
        Public ReadOnly Property WriteFeaturesInPOVectorPointsOrder
            Get
                Return m_Res.Read_ResX(i_Language, "WriteFeaturesInPOVectorPointsOrder.ToolTip")
            End Get
        End Property
        Public ReadOnly Property WriteFeaturesInPOVectorPointsOrderForFixturingPointView
            Get
                Return m_Res.Read_ResX(i_Language, "WriteFeaturesInPOVectorPointsOrderForFixturingPointView.ToolTip")
            End Get
        End Property
        Public ReadOnly Property WriteFeaturesInPOVectorPointsOrderForAlignmentView
            Get
                Return m_Res.Read_ResX(i_Language, "WriteFeaturesInPOVectorPointsOrderForAlignmentView.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' Like the next property, the key has a "Button_" prefix, unlike the other untyped
        ''' POVectorPoints properties.
        ''' </summary>
        Public ReadOnly Property WriteAlignmentAsPOVectorPoints
            Get
                Return m_Res.Read_ResX(i_Language, "Button_WriteAlignmentAsPOVectorPoints.ToolTip")
            End Get
        End Property
        Public ReadOnly Property WriteEinstellpunkteAsPOVectorPoints
            Get
                Return m_Res.Read_ResX(i_Language, "Button_WriteEinstellpunkteAsPOVectorPoints.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ReplaceSinglePOVectorPoint
            Get
                Return m_Res.Read_ResX(i_Language, "ReplaceSinglePOVectorPoint.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Reads a menu header text (".Header"), not a tooltip key.
        ''' </summary>
        Public ReadOnly Property AssignStandardpart
            Get
                ' The property name and the key differ, and the key is spelled "StandartPart".
                ' Keep that spelling when changing the resource files.
                Return m_Res.Read_ResX(i_Language, "MenuItem_StandartPart.Header")
            End Get
        End Property
        ''' <summary>
        ''' Untyped, so it returns Object like the POVectorPoints properties above.
        ''' </summary>
        Public ReadOnly Property PCDVisible
            Get
                Return m_Res.Read_ResX(i_Language, "Button_PCDVisible.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Returns the text cached in the constructor, and never reads the resources again.
        ''' </summary>
        Public ReadOnly Property QDASKField() As String
            Get
                Return _QDASKField
            End Get

        End Property

        ''' <summary>
        ''' Untyped like PCDVisible. The ImportCSV_ToolTip property below is declared As String.
        ''' </summary>
        Public ReadOnly Property PCDConnect
            Get
                Return m_Res.Read_ResX(i_Language, "Button_PCDConnect.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The import menu tooltips from here down use "MenuItem_" keys, where the property name
        ''' minus "_ToolTip" is the key stem.
        ''' </summary>
        Public ReadOnly Property ImportCSV_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportCSV.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ImportIppDms_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportIppDms.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ImportRecent_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportRecent.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ImportImbedded_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportImbedded.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ImportINS_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportINS.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ImportEBM_ToolTip() As String
            Get
                ' The property says "EBM" while the key says "EMB". The resource is found by the
                ' key.
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportEMB.ToolTip")
            End Get
        End Property

        Public ReadOnly Property ImportCSVFileFromComment_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportCSVFileFromComment.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AddLeftFeaturesToCSVFile_ToolTip() As String
            Get
                ' The key is shorter than the property name: "MenuItem_AddLeftFeatures" without
                ' "ToCSVFile".
                Return m_Res.Read_ResX(i_Language, "MenuItem_AddLeftFeatures.ToolTip")
            End Get
        End Property
        Public ReadOnly Property CompareTwoCSVFiles_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_CompareTwoCSVFiles.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ReadPP_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ReadPP.ToolTip")
            End Get
        End Property
        ''' <summary>
        ''' A "MenuItem_" key like the import entries above it.
        ''' </summary>
        Public ReadOnly Property DispatcherEinrichten_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_DispatcherEinrichten.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ImportFUM_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportFUM.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ImportFunktionsmasskatalog_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ImportFunktionsmasskatalog.ToolTip")
            End Get
        End Property
        Public ReadOnly Property F9_ToolTip() As String
            Get
                ' A "Button_" key. The property adds the "_ToolTip" suffix.
                Return m_Res.Read_ResX(i_Language, "Button_F9.ToolTip")
            End Get
        End Property

        Public ReadOnly Property Button_Drucken_ToolTip() As String
            Get
                ' Here the property name keeps the "Button_" prefix, unlike most button properties
                ' in this class.
                Return m_Res.Read_ResX(i_Language, "Button_Drucken.ToolTip")
            End Get
        End Property

        Public ReadOnly Property PosNr_ToolTip() As String
            Get
                ' The key names a DataGrid cell tooltip (DataGridCell_PosNr), not a button.
                Return m_Res.Read_ResX(i_Language, "DataGridCell_PosNr.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Schreibe_Funktionsmasse() As String
            Get
                ' Writing and verifying use separate keys, so each action has its own text.
                Return m_Res.Read_ResX(i_Language, "Schreibe_Funktionsmasse.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Verify_Funktionsmasse() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Verify_Funktionsmasse.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_Fahrzeugstrukturkennzeichen() As String
            Get
                ' Read fresh on each access, unlike Filter_GruppiereFunktionsmasseMTA below, which
                ' returns a cached field.
                Return m_Res.Read_ResX(i_Language, "Filter_Fahrzeugstrukturkennzeichen.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Unlike most Filter_* properties, this one returns the cached field. It holds the English
        ''' default if the constructor did not reach its read.
        ''' </summary>
        Public ReadOnly Property Filter_GruppiereFunktionsmasseMTA() As String
            Get
                Return _Filter_GruppiereFunktionsmasseMTA
            End Get

        End Property


        Public ReadOnly Property Filter_FeatureAndOperationsInExecutionOrder() As String
            Get
                ' A fresh lookup. The blank line before End Property does not change anything.
                Return m_Res.Read_ResX(i_Language, "Filter_FeatureAndOperationsInExecutionOrder.ToolTip")
            End Get

        End Property
        Public ReadOnly Property ToggleButton_Level4Schalter() As String
            Get
                ' The toggle button tooltips use the "ToggleButton_" prefix in both the property
                ' name and the key.
                Return m_Res.Read_ResX(i_Language, "ToggleButton_Level4Schalter.ToolTip")
            End Get

        End Property
        Public ReadOnly Property ToggleButton_BitOnLayerFilter() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ToggleButton_BitOnLayerFilter.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ComboBox_SelectBitOnLayerFilter() As String
            Get
                ' The combo box and the toggle button for the bit-on-layer filter have separate
                ' keys.
                Return m_Res.Read_ResX(i_Language, "ComboBox_SelectBitOnLayerFilter.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ToggleButton_ChangeFeaturesSchalter() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ToggleButton_ChangeFeaturesSchalter.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ToggleButton_RunoutPointIsZero() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ToggleButton_RunoutPointIsZero.ToolTip")
            End Get
        End Property
        Public ReadOnly Property ToggleButton_CenterlineSchalter() As String
            Get
                Return m_Res.Read_ResX(i_Language, "ToggleButton_CenterlineSchalter.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_FeatureAndOperationByLevel() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_FeatureAndOperationByLevel.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ChangeFeaturesAll() As String
            Get
                ' The ChangeFeatures filter texts (All, XYZ, NoXYZ, MissingFidesLine) are each
                ' looked up by their own key.
                Return m_Res.Read_ResX(i_Language, "Filter_ChangeFeaturesAll.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ChangeFeaturesXYZ() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_ChangeFeaturesXYZ.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ChangeFeaturesNoXYZ() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_ChangeFeaturesNoXYZ.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ChangeFeaturesMissingFidesLine() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_ChangeFeaturesMissingFidesLine.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ToleranceChangeDetected() As String
            Get
                ' The three "ChangeDetected" filter texts are separate keys, one per kind of
                ' change.
                Return m_Res.Read_ResX(i_Language, "Filter_ToleranceChangeDetected.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_KFieldChangeDetected() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_KFieldChangeDetected.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Filter_ReportVectorChangeDetected() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Filter_ReportVectorChangeDetected.ToolTip")
            End Get
        End Property


        Public ReadOnly Property Mappen_NotMapped() As String
            Get
                ' The Mappen texts share the prefix "Mappen_". Each mapping state has its own key.
                Return m_Res.Read_ResX(i_Language, "Mappen_NotMapped.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Mappen_ByUniqueKoordinate As String
            Get
                Return m_Res.Read_ResX(i_Language, "Mappen_ByUniqueKoordinate.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Mappen_ByMultipleKoordinate As String
            Get
                Return m_Res.Read_ResX(i_Language, "Mappen_ByMultipleKoordinate.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Mappen_ByUniquePointID As String
            Get
                ' The PointID variants are separate from the Koordinate variants above, for both
                ' the unique and the multiple case.
                Return m_Res.Read_ResX(i_Language, "Mappen_ByUniquePointID.ToolTip")
            End Get
        End Property
        Public ReadOnly Property Mappen_ByMultiplePointID As String
            Get
                Return m_Res.Read_ResX(i_Language, "Mappen_ByMultiplePointID.ToolTip")
            End Get
        End Property

        Public ReadOnly Property Select_Language() As String
            Get
                ' Read in the language this instance was built with, so the language selector's
                ' own tooltip does not change until a new instance is created.
                Return m_Res.Read_ResX(i_Language, "Select_Language.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' The key uses "_Text" with an underscore, unlike the dotted ".ToolTip" keys.
        ''' </summary>
        Public ReadOnly Property LanguageGerman_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Deutsch_ToolStripMenuItem_Text")
            End Get
        End Property

        ''' <summary>
        ''' The same "_Text" key form as LanguageGerman_ToolTip.
        ''' </summary>
        Public ReadOnly Property LanguageEnglish_ToolTip() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Englisch_ToolStripMenuItem_Text")
            End Get
        End Property

        Public ReadOnly Property IsAlreadyPresentPartially() As String
            Get
                ' The key adds a "Feature" prefix that the property name does not have.
                Return m_Res.Read_ResX(i_Language, "FeatureIsAlreadyPresentPartially.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AlignmentIsPresentPartially() As String
            Get
                ' The "partially present" and "present" texts for alignments are separate keys.
                Return m_Res.Read_ResX(i_Language, "AlignmentIsPresentPartially.ToolTip")
            End Get
        End Property
        Public ReadOnly Property AlignmentIsPresent() As String
            Get
                Return m_Res.Read_ResX(i_Language, "AlignmentIsPresent.ToolTip")
            End Get
        End Property
        Public ReadOnly Property VektorPointAlignmentIsPresent() As String
            Get
                ' The key and the property name share the spelling "Vektor".
                Return m_Res.Read_ResX(i_Language, "VektorPointAlignmentIsPresent.ToolTip")
            End Get
        End Property


        Public ReadOnly Property RunCollisionDetectionOnFeatureBlock() As String
            Get
                ' The full and partial feature block operations each have their own key. This
                ' applies to collision detection, delete and select alike.
                Return m_Res.Read_ResX(i_Language, "RunCollisionDetectionOnFeatureBlock.ToolTip")
            End Get
        End Property

        Public ReadOnly Property RunCollisionDetectionOnPartialFeatureBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "RunCollisionDetectionOnPartialFeatureBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeleteFeatureBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "DeleteFeatureBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeletePartialFeatureBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "DeletePartialFeatureBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SelectFeatureBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "SelectFeatureBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SelectPartialFeatureBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "SelectPartialFeatureBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeleteAlignmentBlock() As String
            Get
                ' The alignment block texts come in three variants: full, partial and vector
                ' point. Each variant has its own key.
                Return m_Res.Read_ResX(i_Language, "DeleteAlignmentBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeletePartialAlignmentBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "DeletePartialAlignmentBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property DeleteVectorPointAlignmentBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "DeleteVectorPointAlignmentBlock.ToolTip")
            End Get
        End Property

        Public ReadOnly Property SelectAlignmentBlock() As String
            Get
                ' Select mirrors the delete variants above, with one key per variant.
                Return m_Res.Read_ResX(i_Language, "SelectAlignmentBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SelectPartialAlignmentBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "SelectPartialAlignmentBlock.ToolTip")
            End Get
        End Property
        Public ReadOnly Property SelectVectorPointAlignmentBlock() As String
            Get
                Return m_Res.Read_ResX(i_Language, "SelectVectorPointAlignmentBlock.ToolTip")
            End Get
        End Property

        Public ReadOnly Property IncompletelyDefined() As String
            Get
                ' The key adds "FeatureIs" in front of the property name.
                Return m_Res.Read_ResX(i_Language, "FeatureIsIncompletelyDefined.ToolTip")
            End Get
        End Property

        Public ReadOnly Property IsNormteilMissing() As String
            Get
                ' Read fresh on every access.
                Return m_Res.Read_ResX(i_Language, "IsNormteilMissing.ToolTip")
            End Get
        End Property
        Public ReadOnly Property TheAssignedNormteilTypIsNotSupported() As String
            Get
                Return m_Res.Read_ResX(i_Language, "TheAssignedNormteilTypIsNotSupported.ToolTip")
            End Get
        End Property
        Public ReadOnly Property FeatureIsNotSupported() As String
            Get
                Return m_Res.Read_ResX(i_Language, "FeatureIsNotSupported.ToolTip")
            End Get
        End Property

        Public ReadOnly Property Sortieren() As String
            Get
                Return m_Res.Read_ResX(i_Language, "Sortieren.ToolTip")
            End Get
        End Property

        Public ReadOnly Property WriteFeature() As String
            Get
                ' The plain and flipped write texts are separate keys for both features and vector
                ' points.
                Return m_Res.Read_ResX(i_Language, "WriteFeature.ToolTip")
            End Get
        End Property

        Public ReadOnly Property WriteFeatureFlipped() As String
            Get
                Return m_Res.Read_ResX(i_Language, "WriteFeatureFlipped.ToolTip")
            End Get
        End Property

        Public ReadOnly Property WriteVectorPoint() As String
            Get
                Return m_Res.Read_ResX(i_Language, "WriteVectorPoint.ToolTip")
            End Get
        End Property

        Public ReadOnly Property WriteVectorPointFlipped() As String
            Get
                Return m_Res.Read_ResX(i_Language, "WriteVectorPointFlipped.ToolTip")
            End Get
        End Property

        Public ReadOnly Property Filtern() As String
            Get
                ' A plain ".ToolTip" lookup. Read fresh on every access.
                Return m_Res.Read_ResX(i_Language, "Filtern.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Also used by the constructor for VerifyAll_MeasurementRoutineHasChanges. A key change
        ''' affects both places.
        ''' </summary>
        Public ReadOnly Property MeasurementRoutineHasChanges() As String
            Get
                ' Every access makes a new Read_ResX call, including the one the constructor
                ' makes.
                Return m_Res.Read_ResX(i_Language, "MeasurementRoutineHasChanges.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Also used by the constructor for VerifyAll_MeasurementRoutineWithoutChanges.
        ''' </summary>
        Public ReadOnly Property MeasurementRoutineWithoutChanges() As String
            Get
                ' Every access reads the resources again. The constructor's call happens once,
                ' during construction.
                Return m_Res.Read_ResX(i_Language, "MeasurementRoutineWithoutChanges.ToolTip")
            End Get
        End Property


        ''' <summary>
        ''' Overridable so derived classes can add work around the notification. RaiseEvent does
        ''' nothing when no handler is attached, so calling it before any binding exists is
        ''' harmless.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            ' Me is passed as the sender and only the property name travels in the event args.
            ' Listeners get the new value by reading the property again.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
