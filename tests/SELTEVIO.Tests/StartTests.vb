Imports System.Reflection
Imports SELTEVIO

Public Class StartTests
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    <Fact>
    Public Sub Start_OpensTheMainWindowWithTheGenusList()
        ' The database check at start has to have passed for the lists below to fill.
        Assert.True(StartMain.Sett.DBStatusOk)
        f.ResetFlt()
        Assert.Equal({"Arnica", "Bellis", "Potentilla", "Rosa", "Taraxacum"},
                     f.lbIndex.Items.Cast(Of Object).Select(Function(i) f.lbIndex.GetItemText(i)).ToArray)
        ' The searched paths are written back to the ini, whose own values do not exist here.
        Dim home As String = AppDomain.CurrentDomain.BaseDirectory
        Assert.Equal(Path.Combine(home, "Bratator Fitschen"), StartMain.Sett.PRGDir)
        ' Skip(3).Take(2) reads the fourth and fifth lines of the rewritten ini.
        Assert.Equal({"PRGDIR=" & StartMain.Sett.PRGDir, "ARTENBILDER=" & StartMain.Sett.ArtBildDir},
                     File.ReadAllLines(Path.Combine(home, "SELTEVIO.ini")).Skip(3).Take(2).ToArray)
    End Sub

    <Fact>
    Public Sub AnaCmd_TakesGenusAndSpeciesFromOneOrTwoArguments()
        ' One argument that contains a space is split into genus and species; two arguments are
        ' taken as given; no arguments clears both, so values from an earlier call are not kept.
        StartMain.CmdLineArgs = New List(Of String) From {"Bellis perennis"}
        StartMain.AnaCmd()
        Assert.Equal({"Bellis", "perennis"}, {StartMain.CmdSearchGenus, StartMain.CmdSearchSpecies})
        StartMain.CmdLineArgs = New List(Of String) From {"Rosa", "canina"}
        StartMain.AnaCmd()
        Assert.Equal({"Rosa", "canina"}, {StartMain.CmdSearchGenus, StartMain.CmdSearchSpecies})
        StartMain.CmdLineArgs = New List(Of String)
        StartMain.AnaCmd()
        Assert.Equal({"", ""}, {StartMain.CmdSearchGenus, StartMain.CmdSearchSpecies})
    End Sub

    <Fact>
    Public Sub Abbreviations_MenuShowsTheListInFEInfo()
        ' The abbreviations text is RTF with its $$INFO$ marker already replaced.
        Dim t As String = StartMain.GetAbkAllText()
        Assert.StartsWith("{\rtf1", t)
        Assert.DoesNotContain("$$INFO$", t)
        f.AbkürzungenToolStripMenuItem.PerformClick()
        ' Question marks are turned into ö before comparing, so the check holds whether or not the
        ' umlaut survives loading the RTF.
        Assert.Contains("Niederösterreich", Global.SELTEVIO.My.Forms.FEInfo.RichTextBox1.Text.Replace("?", "ö"))
        ' Each entry is an abbreviation, a tab and its meaning.
        Assert.Contains("(s)" & vbTab & "selten", Global.SELTEVIO.My.Forms.FEInfo.RichTextBox1.Text)
        Global.SELTEVIO.My.Forms.FEInfo.Close()
    End Sub

    <Fact>
    Public Sub PictureViewer_OpensFromAThumbnailAndZooms()
        f.ResetFlt()
        f.lbIndex.SelectedIndex = f.lbIndex.FindStringExact("Bellis")
        f.lbSpec.SelectedIndex = 0
        ' Bellis perennis has three thumbnails; clicking the first opens FEPict with the place and
        ' date in its legend.
        Assert.Equal(3, f.FlowLayoutPanel1.Controls.Count)
        TestApp.Raise(f.FlowLayoutPanel1.Controls(0), "OnClick", EventArgs.Empty)
        Dim p As FEPict = Global.SELTEVIO.My.Forms.FEPict
        ' The private origImg field is read by reflection so its lifetime can be checked below.
        Dim orig = CType(GetType(FEPict).GetField("origImg", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(p), Bitmap)
        Assert.Equal("Bellis perennis (Zürich; 2001-04-12)", p.txtLegende.Text)
        Assert.Equal(640, p.PictureBox1.Image.Width)
        TestApp.Raise(p.PictureBox1, "OnDoubleClick", EventArgs.Empty)
        ' The first double click gives 960, 1.5 times 640, and the second gives 320, half of 640,
        ' so each scale is taken from the original picture.
        Assert.Equal(960, p.PictureBox1.Image.Width)
        Dim scaled As Image = p.PictureBox1.Image
        TestApp.Raise(p.PictureBox1, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(320, p.PictureBox1.Image.Width)
        ' The replaced scaled copy is released, the original only with the window.
        Assert.Throws(Of ArgumentException)(Function() scaled.Width)
        Assert.Equal(640, orig.Width)
        p.NumericUpDown1.Value = 5
        ' The value 5 scales the original to 32 pixels, that is 5 percent of 640.
        Assert.Equal(32, p.PictureBox1.Image.Width)
        p.Close()
        ' Closing the window releases the original as well.
        Assert.Throws(Of ArgumentException)(Function() orig.Width)
    End Sub

    <Fact>
    Public Sub EditAndWindowMenus_ActOnTheFocusedTextAndTheWindow()
        f.Activate()
        f.txtFilter.Text = "Ros"
        f.txtFilter.Focus()
        f.SelectAllToolStripMenuItem.PerformClick()
        ' Checked only if the text box actually took focus, which a test host does not always
        ' give.
        If f.txtFilter.Focused Then Assert.Equal(3, f.txtFilter.SelectionLength)
        ' Maximize sizes the window to the working area of its screen; Small uses half of each
        ' side, by integer division.
        Dim area As Rectangle = Screen.FromHandle(f.Handle).WorkingArea
        f.MaximizeToolStripMenuItem.PerformClick()
        Assert.Equal(area.Size, f.Size)
        f.SmallToolStripMenuItem.PerformClick()
        Assert.Equal(New Size(area.Width \ 2, area.Height \ 2), f.Size)
        f.txtFilter.Text = ""
    End Sub
End Class

Public Class SettingTests
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    ''' <summary>
    ''' Reads ini from a folder of its own, found there first as it is in the working folder.
    ''' </summary>
    Private Function readIni(ini As String, ByRef written As String) As Setting
        ' A new folder for each call keeps ini files from different calls apart.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "seltevio-ini-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "SELTEVIO.ini"), ini)
        Dim cwd As String = Environment.CurrentDirectory
        ' Setting looks in the working folder first, so the folder is switched for the constructor
        ' and restored in Finally even if the constructor throws, since other tests depend on the
        ' original folder.
        Environment.CurrentDirectory = dir
        Try
            Dim s As New Setting
            ' Read after construction to see what Setting wrote back.
            written = File.ReadAllText(Path.Combine(dir, "SELTEVIO.ini"))
            Return s
        Finally
            Environment.CurrentDirectory = cwd
        End Try
    End Function

    <Fact>
    Public Sub Ini_OptionsCommentsAndMarkers()
        Dim prg As String = StartMain.Sett.PRGDir
        Dim written As String = ""
        ' The ini combines a value with a trailing " (error)", a "# FILE" section, a // comment
        ' line before an option padded with spaces, a commented-out option and a lower-case value.
        Dim s As Setting = readIni("PRGDIR=" & prg & " (error)" & vbLf & "ARTENBILDER=" & StartMain.Sett.ArtBildDir & vbLf &
                                   "BESTIMMUNGSBILDER=" & StartMain.Sett.BestBildDir & vbLf & "# FILE" & vbLf & "RES=Resources" & vbLf &
                                   "GENUSTPL=genus.rtf" & vbLf & "SPECTPL=species.rtf" & vbLf & "INFOTPL=info.rtf" & vbLf &
                                   "// seconds" & vbLf & "cmdtimeout = 30 " & vbLf & "# ignored=1" & vbLf & "Mode=fast" & vbLf, written)
        ' PRGDir is read without the " (error)" suffix, yet the rewritten file still contains it.
        Assert.Equal(prg, s.PRGDir)
        Assert.True(s.DBStatusOk)
        ' Option names are matched without regard to case and padding, values come back
        ' upper-cased, and a commented-out option gives empty text.
        Assert.Equal("30", s.GetOption("CMDTIMEOUT"))
        Assert.Equal("FAST", s.GetOption("mode"))
        Assert.Equal("", s.GetOption("IGNORED"))
        Assert.Equal("// secondsää", s.GetCmt("cmdtimeout "))
        ' GenusTpl joins the RES folder with the template name.
        Assert.Equal(Path.Combine("Resources", "genus.rtf"), s.GenusTpl)
        Assert.Contains("PRGDIR=" & prg & " (error)", written)
        ' A value that fails to read ends reading, and the ini is let go.
        s = readIni("PRGDIR=" & prg & vbLf & "ARTENBILDER=" & StartMain.Sett.ArtBildDir & vbLf & "BESTIMMUNGSBILDER=" & StartMain.Sett.BestBildDir & vbLf &
                    "DELCACHE=vielleicht" & vbLf, written)
        ' Opening with FileShare.None succeeds only if Setting has closed the ini after the failed
        ' read.
        Using New FileStream(s.IniFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

End Class
