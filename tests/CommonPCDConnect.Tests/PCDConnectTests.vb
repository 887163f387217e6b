Imports System.Globalization
Imports System.Threading
Imports Common.PCDConnect
Imports Xunit

Public Class PCDConnectTests
    ' The connection texts are written by the module's StringRes and read in i_Culture's language
    ' (the switch's tooltip in the thread's UI culture); languages other than German read English.
    <Fact>
    Public Sub TextsFollowTheCulture()
        i_Culture = New CultureInfo("de-DE")
        Assert.Equal("Mit PC-DMIS verbunden", Localized_Messages.ToolTip_Connected)
        i_Culture = New CultureInfo("cs-CZ")
        Assert.Equal("Connected with PC-DMIS", Localized_Messages.ToolTip_Connected)
        Dim ui = Thread.CurrentThread.CurrentUICulture
        Try
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
            Assert.Equal("Mit PC-DMIS verbinden", Localized_Tooltip.PCDConnectSwitch)
        Finally
            Thread.CurrentThread.CurrentUICulture = ui
        End Try
    End Sub

    <Fact>
    Public Sub ConnectsToThePCDMISAutomationObject()
        Dim connected As Boolean, visible As Boolean, msg As String = ""
        Dim app = PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors(connected, visible, msg)
        Assert.True(connected, msg)
        Assert.NotNull(app)
        Assert.Equal(app.Visible, visible)
    End Sub
End Class
