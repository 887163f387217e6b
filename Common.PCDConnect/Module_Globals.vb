Imports System.Globalization

''' <summary>
''' The connection texts (PCDConnect.*.resx, written on the first use of the module) and the
''' culture whose language Localized_Messages shows them in.
''' </summary>
Public Module Module_Globals
    Public i_Res As New PCDConnectRessources.StringRes()
    Public i_Culture As CultureInfo = CultureInfo.CurrentUICulture
End Module
