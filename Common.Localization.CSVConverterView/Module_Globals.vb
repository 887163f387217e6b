''' <summary>
''' The string tables every Localize_* section reads: m_Res (CSV converter, CSVKonverter.*.resx) and
''' m_ResDMIS (DMIS converter, DMISConverter.*.resx). Both are made, and their files written, on
''' the first use of the module.
''' </summary>
Public Module Module_Globals
    Public m_Res As New Localize.StringRes()
    Public m_ResDMIS As New Global.Common.Localization.DMISConverterView.StringRes()
End Module
