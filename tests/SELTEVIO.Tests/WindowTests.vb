Imports SELTEVIO

Public Class WindowTests
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    <Fact>
    Public Sub Settings_ShowsTheSettingsInAPropertyGrid()
        Dim shown As Object = Nothing
        ' The grid holds the very Setting instance that the program uses, so edits change the live
        ' settings.
        TestApp.OnDialog(Of FEForma4)(Sub(w) shown = w.PropertyGrid1.SelectedObject)
        f.EinstellungenToolStripMenuItem.PerformClick()
        Assert.Same(StartMain.Sett, shown)
    End Sub

    <Fact>
    Public Sub About_ShowsTitleVersionCopyrightAndDescription()
        Dim texts As String() = Nothing
        ' The texts come from the assembly info; the title is prefixed with "Über".
        TestApp.OnDialog(Of AboutBoxLF)(Sub(w) texts = {w.Text, w.LabelVersion.Text, w.LabelCopyright.Text, w.TextBoxDescription.Text})
        f.AboutToolStripMenuItem.PerformClick()
        Dim info = Global.SELTEVIO.My.Application.Info
        Assert.Equal({"Über " & info.Title, "Version " & info.Version.ToString, info.Copyright, info.Description}, texts)
    End Sub

    <Fact>
    Public Sub TextPages_OpenFEWebOnTheirPageOrMap()
        ' The map page hides the back button, while text pages show both back and forward; both
        ' menus reuse the one FEWeb instance.
        f.KarteZumGebietDerFloraToolStripMenuItem.PerformClick()
        Dim w As FEWeb = Global.SELTEVIO.My.Forms.FEWeb
        Assert.Equal("Karte zum Gebiet der Flora", w.Text)
        Assert.False(w.btBack.Visible)
        f.IntroductionToolStripMenuItem.PerformClick()
        Assert.Equal("Vorwort", w.Text)
        Assert.True(w.btBack.Visible And w.btForward.Visible)
        w.Close()
    End Sub
End Class
