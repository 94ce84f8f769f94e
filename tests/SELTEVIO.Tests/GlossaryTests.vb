Imports SELTEVIO

Public Class GlossaryTests
    ''' <summary>
    ''' The main window from TestApp.MainWindow, started once per run and shown again if a test has
    ''' quit it, so every test here shares one form and must undo what it changes.
    ''' </summary>
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    Private Function shownTerms() As String()
        ' Reads the terms of the default FEForma3 instance as display strings, so that they can be
        ' compared in order with an expected array.
        Return Global.SELTEVIO.My.Forms.FEForma3.lbTerms.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
    End Function

    <Fact>
    Public Sub Button_WithTypedText_OpensTheTermWithExplanationAndPlate()
        ' Lower-case input still opens "Achäne", so the lookup ignores case; the picture path is
        ' checked only at its end because the absolute folder differs between machines.
        f.txtFind.Text = "achäne"
        f.btGlossary.PerformClick()
        Dim g As FEForma3 = Global.SELTEVIO.My.Forms.FEForma3
        Assert.Equal("Achäne", g.lbTerm.Text)
        Assert.StartsWith("Schließfrucht", g.txtDescription.Text)
        Assert.Equal("Tafel 2: Blütenstände", g.lbPlate.Text)
        Assert.EndsWith(Path.Combine("bestimmungsbilder", "gross", "2.jpg"), g.PictureBox1.ImageLocation)
        ' A longer phrase still opens "Pappus", and the label stays empty for a term with no
        ' plate.
        f.txtFind.Text = "Pappus der Korbblütler"
        f.btGlossary.PerformClick()
        Assert.Equal("Pappus", Global.SELTEVIO.My.Forms.FEForma3.lbTerm.Text)
        Assert.Equal("", Global.SELTEVIO.My.Forms.FEForma3.lbPlate.Text)
        ' Clearing the search box and closing the glossary leaves the shared window the way later
        ' tests expect it.
        f.txtFind.Text = ""
        Global.SELTEVIO.My.Forms.FEForma3.Close()
    End Sub

    <Fact>
    Public Sub Button_WithSelectedTextAndDoubleClick_OpenTheSelectedTerm()
        ' ResetFlt undoes any genus filter left by another test, so FindStringExact can find
        ' "Bellis", whose text contains "Pappus" (six characters).
        f.ResetFlt()
        f.lbIndex.SelectedIndex = f.lbIndex.FindStringExact("Bellis")
        f.RichTextBox1.Select(f.RichTextBox1.Text.IndexOf("Pappus"), 6)
        ' Selecting from code raises no selection event, so the event is raised by reflection
        ' before the button reads the selection.
        TestApp.Raise(f.RichTextBox1, "OnSelectionChanged", EventArgs.Empty)
        f.btGlossary.PerformClick()
        Assert.Equal("Pappus", Global.SELTEVIO.My.Forms.FEForma3.lbTerm.Text)
        Global.SELTEVIO.My.Forms.FEForma3.Close()
        f.RichTextBox1.Select(f.RichTextBox1.Text.IndexOf("Pappus"), 6)
        ' A left double click on the same selection opens the term without the button.
        TestApp.Raise(f.RichTextBox1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal("Pappus", Global.SELTEVIO.My.Forms.FEForma3.lbTerm.Text)
        Assert.StartsWith("Haarkranz", Global.SELTEVIO.My.Forms.FEForma3.txtDescription.Text)
        Global.SELTEVIO.My.Forms.FEForma3.Close()
    End Sub

    <Fact>
    Public Sub Menu_OpensTheWholeGlossary()
        Dim terms As String() = Nothing
        ' The menu opens FEForma3 modally, so the look must be registered before the click, and
        ' the terms are copied while the dialog is still open.
        TestApp.OnDialog(Of FEForma3)(Sub(g) terms = g.lbTerms.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray)
        f.GlossaryToolStripMenuItem.PerformClick()
        Assert.Equal({"Achäne", "Blattrosette", "Blütenbecher", "Körbchen", "Pappus", "spatelförmig"}, terms)
    End Sub

    <Fact>
    Public Sub UnknownTerm_SaysNothingFoundAndTheButtonListsItsFirstTwoLetters()
        f.txtFind.Text = "Xylem"
        f.cbSearchresult.Items.Clear()
        ' Selecting an entry in the search-result box is enough to run the glossary lookup and
        ' write the status text.
        f.cbSearchresult.Items.Add(New GlossaryElement("Xylem", ""))
        f.cbSearchresult.SelectedIndex = 0
        Assert.Equal("Glossar: Nichts gefunden für /Xylem/", f.ToolStripStatusLabel2.Text)
        f.txtFind.Text = "Blattwerk grün"
        ' "Blattwerk grün" matches no term, so the window lists the terms that begin with its
        ' first two letters, "Bl".
        f.btGlossary.PerformClick()
        Assert.Equal({"Blattrosette", "Blütenbecher"}, shownTerms())
        Global.SELTEVIO.My.Forms.FEForma3.Close()
        f.cbSearchresult.Items.Clear()
        f.txtFind.Text = ""
    End Sub

    <Fact>
    Public Sub Filter_NarrowsToTermsBeginningWithItsTextUntilTheWindowHasListedThem()
        ' The spaces around "sp" show that the filter text is trimmed; setting the filter alone
        ' leaves all six terms, and only SetFilterOn narrows the list.
        StartMain.Gl.SetFilter(" sp ")
        Assert.Equal(6, StartMain.Gl.GetList().Count)
        StartMain.Gl.SetFilterOn()
        Assert.Equal({"spatelförmig"}, StartMain.Gl.GetList().Select(Function(g) g.Term).ToArray)
        Global.SELTEVIO.My.Forms.FEForma3.Show()
        Assert.Equal({"spatelförmig"}, shownTerms())
        ' Once FEForma3 has listed the filtered terms, GetList is back to all six, so a filter
        ' holds for one listing only.
        Assert.Equal(6, StartMain.Gl.GetList().Count)
        Global.SELTEVIO.My.Forms.FEForma3.Close()
        ' Search takes a whole term, ignoring case and trailing spaces, so a prefix such as "Achä"
        ' finds nothing.
        Assert.Null(StartMain.Gl.Search("Achä"))
        Assert.Equal("Pappus", StartMain.Gl.Search("PAPPUS ").Term)
    End Sub
End Class
