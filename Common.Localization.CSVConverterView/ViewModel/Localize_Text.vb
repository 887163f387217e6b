' Supplies localized label and status texts for the converter's views, each looked up through
' m_Res.Read_ResX with the language given to the constructor. Two values, UnDefiniert and Wahr,
' are read once in the constructor and cached. Every other property performs a fresh lookup on
' each read, so it costs one lookup per access. A few getters append fixed punctuation to the
' resource text before returning it.
Imports System.ComponentModel
Namespace ViewModel
    Public Class Localize_Text
        ''' <summary>
        ''' The language passed to every lookup. It cannot change after construction, so another
        ''' language needs a new instance.
        ''' </summary>
        Private i_Language As String

        Sub New(ByVal SelectedLanguage As String)
            i_Language = SelectedLanguage
            ' Only these two cached reads are guarded. Lookups in the other getters are not caught
            ' here, so any exception from them reaches the caller.
            Try
                ' If this read throws, neither field is set. If only the next read throws,
                ' _UnDefiniert keeps its text and _Wahr stays Nothing.
                _UnDefiniert = m_Res.Read_ResX(i_Language, "UnDefiniert.Text")
                _Wahr = m_Res.Read_ResX(i_Language, "Wahr.Text")
            Catch ex As Exception
                ' The failure is reported in a WPF message box and construction still completes.
                ' The object stays usable, with Nothing in whichever cached field was not read.
                Windows.MessageBox.Show(ex.Message, "Localize_Text - Sub New()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub
        Public ReadOnly Property UpperTolerance As String
            Get
                Return m_Res.Read_ResX(i_Language, "TextBlock_UpperTol.Text")
            End Get
        End Property
        Public ReadOnly Property LowerTolerance As String
            Get
                Return m_Res.Read_ResX(i_Language, "TextBlock_LowerTol.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesAll As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesAll.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesXYZ As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesXYZ.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesNoXYZ As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesNoXYZ.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesMissingFidesLine As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesMissingFidesLine.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesTolerance As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesTolerance.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesKField As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesKField.Text")
            End Get
        End Property
        Public ReadOnly Property ChangeFeaturesReportVector As String
            Get
                Return m_Res.Read_ResX(i_Language, "ChangeFeaturesReportVector.Text")
            End Get
        End Property
        Public ReadOnly Property OlderFileStatus As String
            Get
                ' A space and colon are appended here, so the resource text itself should omit
                ' them; for example, a stored value Old yields Old :.
                Return m_Res.Read_ResX(i_Language, "OlderFileStatus.Text") & " :"
            End Get
        End Property
        Public ReadOnly Property NewerFileStatus As String
            Get
                Return m_Res.Read_ResX(i_Language, "NewerFileStatus.Text") & " :"
            End Get
        End Property
        Public ReadOnly Property CompareFiles As String
            Get
                Return m_Res.Read_ResX(i_Language, "CompareFiles.Text")
            End Get
        End Property
        Public ReadOnly Property Anzahl As String
            Get
                Return m_Res.Read_ResX(i_Language, "Anzahl.Text")
            End Get
        End Property
        Public ReadOnly Property Suchen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Suchen.Text")
            End Get
        End Property
        Public ReadOnly Property Laden As String
            Get
                ' An ellipsis is added after the resource text; for example, a stored value Load
                ' yields Load....
                Return m_Res.Read_ResX(i_Language, "Laden.Text") & "..."
            End Get
        End Property
        '------------------------PACKAGE.CSV--------------------------
        Private _UnDefiniert As String
        Public ReadOnly Property UnDefiniert As String
            Get
                Return _UnDefiniert
            End Get
        End Property
        Private _Wahr As String
        Public ReadOnly Property Wahr As String
            Get
                Return _Wahr
            End Get
        End Property
        ''' <summary>
        ''' From here on the getters again read the resource on every access instead of using cached
        ''' fields.
        ''' </summary>
        Public ReadOnly Property ReferencedFeaturesNotFound As String
            Get
                Return m_Res.Read_ResX(i_Language, "ReferencedFeaturesNotFound.Text")
            End Get
        End Property
        Public ReadOnly Property VorhandeneNormteile As String
            Get
                Return m_Res.Read_ResX(i_Language, "VorhandeneNormteile.Text")
            End Get
        End Property
        Public ReadOnly Property BenötigteNormteile As String
            Get
                Return m_Res.Read_ResX(i_Language, "BenötigteNormteile.Text")
            End Get
        End Property
        Public ReadOnly Property Thickness As String
            Get
                Return m_Res.Read_ResX(i_Language, "Thickness.Text")
            End Get
        End Property
        Public ReadOnly Property RadioButton_CreateNewMeasurementRoutine As String
            Get
                Return m_Res.Read_ResX(i_Language, "RadioButton_CreateNewMeasurementRoutine.Text")
            End Get
        End Property

        Public ReadOnly Property RadioButton_AppendToActiveMeasurementRoutine As String
            Get
                Return m_Res.Read_ResX(i_Language, "RadioButton_AppendToActiveMeasurementRoutine.Text")
            End Get
        End Property
    End Class
End Namespace
