Imports SELTEVIO

Public Class PlantIndexTests
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    <Fact>
    Public Sub Genus_ShowsItsTextAndFillsTheSpeciesList()
        ' Clears any filter so that every genus is listed.
        f.ResetFlt()
        ' Selecting a genus shows its text and lists its species; selecting index 1 then shows the
        ' text for Rosa canina.
        f.lbIndex.SelectedIndex = f.lbIndex.FindStringExact("Rosa")
        Assert.StartsWith("Rosa L.", f.RichTextBox1.Text)
        Assert.Equal({"Rosa arvensis", "Rosa canina"}, f.lbSpec.Items.Cast(Of Object).Select(Function(i) f.lbSpec.GetItemText(i)).ToArray)
        f.lbSpec.SelectedIndex = 1
        Assert.StartsWith("Rosa canina L.", f.RichTextBox1.Text)
        ' Rosa canina has one thumbnail, while Bellis perennis has three in StartTests.
        Assert.Equal(1, f.FlowLayoutPanel1.Controls.Count)
    End Sub

    <Fact>
    Public Sub Filter_ButtonAndCheckBoxNarrowTheGenusListAndAnEmptyFilterResetsIt()
        f.txtFilter.Text = "ta"
        f.btSetFilter.PerformClick()
        Assert.Equal({"Taraxacum"}, f.lbIndex.Items.Cast(Of Object).Select(Function(i) f.lbIndex.GetItemText(i)).ToArray)
        ' Unchecking the box brings back all five genera; a filter with an apostrophe matches none
        ' and does not fail.
        f.ckFilter.Checked = False
        Assert.Equal(5, f.lbIndex.Items.Count)
        f.txtFilter.Text = "Po'"
        f.ckFilter.Checked = True
        Assert.Equal(0, f.lbIndex.Items.Count)
        ' An empty filter applied with the button resets the list to all five genera.
        f.txtFilter.Text = ""
        f.btSetFilter.PerformClick()
        Assert.Equal(5, f.lbIndex.Items.Count)
    End Sub

    <Fact>
    Public Sub StartFilter_SelectsItsGenusAndSpecies()
        ' SetStartFlt takes effect on Reload, and the species part "can" is enough to pick Rosa
        ' canina.
        f.SetStartFlt("Rosa", "can")
        f.Reload()
        Assert.Equal("Rosa", TestApp.SelectedText(f.lbIndex))
        Assert.Equal("Rosa canina", TestApp.SelectedText(f.lbSpec))
        Assert.StartsWith("Rosa canina L.", f.RichTextBox1.Text)
        ' Clears the filter so that later tests see every genus.
        f.txtFilter.Text = ""
        f.ResetFlt()
    End Sub

    <Fact>
    Public Sub SearchHit_SelectsItsGenusAndSpecies()
        ' Hits are listed by full name with authors; selecting one selects its genus and species
        ' in both lists.
        f.txtFind.Text = "hagebutte"
        f.btSearch.PerformClick()
        Assert.Equal({"Rosa arvensis Huds.", "Rosa canina L."}, f.cbSearchresult.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray)
        f.cbSearchresult.SelectedIndex = 0
        Assert.Equal("Rosa", TestApp.SelectedText(f.lbIndex))
        Assert.Equal("Rosa arvensis", TestApp.SelectedText(f.lbSpec))
        ' A wildcard word together with a second word still yields a single hit, because each
        ' further term narrows the result.
        f.txtFind.Text = "Gänse* rasen"
        f.btSearch.PerformClick()
        Assert.Equal({"Bellis perennis L."}, f.cbSearchresult.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray)
        ' A term that matches nothing leaves nothing for the next term to narrow.
        f.txtFind.Text = "xylem hagebutte"
        f.btSearch.PerformClick()
        Assert.Empty(f.cbSearchresult.Items)
        ' An unbalanced parenthesis yields the "nichts gefunden" text rather than an error.
        f.txtFind.Text = "(rose"
        f.btSearch.PerformClick()
        Assert.Equal("nichts gefunden", f.cbSearchresult.Text)
        f.txtFind.Text = ""
    End Sub

    <Fact>
    Public Sub PlantSystem_FamilyGenusRules()
        ' GetFamily4Genus maps a genus to its family, and gives empty text for a genus not in the
        ' data or for Nothing.
        Assert.Equal("Rosaceae", StartMain.Pi.GetFamily4Genus("Potentilla"))
        Assert.Equal("Asteraceae", StartMain.Pi.GetFamily4Genus("Arnica"))
        Assert.Equal("", StartMain.Pi.GetFamily4Genus("Quercus"))
        Assert.Equal("", StartMain.Pi.GetFamily4Genus(Nothing))
        ' Id 14 is a genus and 15 is not; GetGenusId reads the genus from the first word of a full
        ' name and gives 0 for an unknown genus.
        Assert.True(StartMain.Pi.IsGenus(14))
        Assert.False(StartMain.Pi.IsGenus(15))
        Assert.Equal(14, StartMain.Pi.GetGenusId("Potentilla erecta (L.) Räusch."))
        Assert.Equal(0, StartMain.Pi.GetGenusId("Quercus robur L."))
        ' An empty genus returns all six species; "Rosa" returns only its two.
        Assert.Equal(6, StartMain.Pi.GetListOfSpecinfo("").Count)
        Assert.Equal({"Rosa arvensis", "Rosa canina"}, StartMain.Pi.GetListOfSpecinfo("Rosa").Select(Function(s) s.LnameProperty).ToArray)
    End Sub
End Class
