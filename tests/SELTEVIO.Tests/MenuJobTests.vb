Imports System.Drawing.Printing
Imports SELTEVIO

Public Class MenuJobTests
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    <Fact>
    Public Sub ExportPictureData_WritesOneRowAPicture()
        ' The export writes bratatorpic.csv in the working folder: a header and ten rows; every
        ' field is quoted, even an empty picture path.
        f.ExportBilddatenToolStripMenuItem.PerformClick()
        Dim lines As String() = File.ReadAllLines("bratatorpic.csv")
        Assert.Equal(11, lines.Length)
        Assert.Equal("SourceDBCode,ObjectShortName,ObjectLongName,PicturePath,PictureFileName,Location,PictureTimestamp,Link1Key", lines(0))
        Assert.Contains("""SCHFIT"",""Bellis perennis"",""Bellis perennis L."","""",""bellis_perennis_1.jpg"",""Zürich"",""2001-04-12"",""3""", lines)
    End Sub

    <Fact>
    Public Sub Print_LaysOutALongTextOnSeveralPages()
        ' Two hundred lines joined by line feeds make a text longer than one page, so Print has to
        ' stop partway through.
        Dim rtb As New RichTextBox With {.Text = String.Join(vbLf, Enumerable.Range(1, 200).Select(Function(i) "Zeile " & i))}
        Dim starts As New List(Of Integer)
        ' An 850 by 1100 bitmap stands in for a page, so Print can lay out pages without a
        ' printer; the 650 by 900 rectangle at 100,100 bounds each page.
        Using bm As New Bitmap(850, 1100), g As Graphics = Graphics.FromImage(bm)
            Dim pos As Integer = 0
            While pos < rtb.TextLength
                starts.Add(pos)
                ' Print returns the index of the first character not yet printed, and the next
                ' call starts there; the loop ends when that index reaches TextLength.
                pos = Win32Api.Print(rtb, pos, rtb.TextLength, New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing))
            End While
            Assert.Equal(rtb.TextLength, pos)
        End Using
        Assert.True(starts.Count > 1)
        ' Every page after the first starts just after a line feed, so no line is split across two
        ' pages.
        Assert.True(starts.Skip(1).All(Function(s) rtb.Text(s - 1) = vbLf))
    End Sub

    <Fact>
    Public Sub PrintPreview_LeavesTheNextPrintToThePrinter()
        ' The controller held before the preview is compared afterwards, to show that the preview
        ' leaves it in place for a real print.
        Dim controller = f.PrintDocument1.PrintController
        OnDialog(Of PrintPreviewDialog)(Sub(d) Assert.Same(f.PrintDocument1, d.Document))
        f.PrintPreviewToolStripMenuItem.PerformClick()
        Assert.Same(controller, f.PrintDocument1.PrintController)
    End Sub

    <Fact>
    Public Sub DeleteCache_RemovesTheIndexFilesAtExit()
        ' The three index files are expected in the program data folder.
        Dim files = {"ftidx.dat", "ftwordfreq.dat", "ftidLatName.dat"}.Select(Function(n) Path.Combine(StartMain.PrgDataDir, n)).ToList()
        ' The first search of the run writes the index files.
        f.btSearch.PerformClick()
        Assert.All(files, Sub(p) Assert.True(File.Exists(p)))
        ' The files are checked only after the exit, which is when the cache deletion takes
        ' effect.
        f.DeleteCacheToolStripMenuItem.PerformClick()
        f.ExitToolStripMenuItem.PerformClick()
        ' Takes the quit message that Application.Exit posts, so that later tests open their windows.
        Application.DoEvents()
        ' Set back so that later exits in this shared run keep the cache.
        StartMain.Sett.DeleteCache = False
        Assert.All(files, Sub(p) Assert.False(File.Exists(p)))
    End Sub

    <Fact>
    Public Sub Folders_AreHandedToExplorer()
        ' Deleted first so that Opened counts only the lines written by this test.
        File.Delete("opened.log")
        ' One at a time: the stand-ins' appends to one log could overwrite each other.
        Dim lines As String() = {}
        For Each item As ToolStripMenuItem In {f.ProgramToolStripMenuItem, f.ProgrammDatenToolStripMenuItem, f.UserDatenToolStripMenuItem}
            item.PerformClick()
            ' Each click waits until the log has one line more than before the click.
            lines = Opened("opened.log", lines.Length + 1)
        Next
        ' Mono parses the arguments as a shell does, so the backslashes in the folders drop out.
        For Each d As String In {StartMain.Sett.HomeDir, StartMain.PrgDataDir, StartMain.UserDataDir}
            Assert.Contains(lines, Function(l) l.EndsWith(" explorer.exe " & d.Replace("\", "")))
        Next
    End Sub

    <Fact>
    Public Sub OriginalFrontEnd_StartsOrigAppInTheDataFolder()
        ' The log is expected in PRGDir, the folder the started program runs in.
        Dim log As String = Path.Combine(StartMain.Sett.PRGDir, "opened.log")
        File.Delete(log)
        f.StartBratatorFitschenToolStripMenuItem.PerformClick()
        ' The logged line ends with the program name and a space, with no arguments after it.
        Assert.EndsWith(" Bratator Fitschen.exe ", Opened(log, 1).Single())
    End Sub

    ''' <summary>
    ''' The lines that the stand-in desktop program wrote to its log, once there are count of them.
    ''' </summary>
    Private Function Opened(log As String, count As Integer) As String()
        ' Polls up to 100 times at 100 ms each, about ten seconds, because the program runs in its
        ' own process; after that the log is read anyway, and a log that is still missing throws.
        For i As Integer = 1 To 100
            If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(log)
    End Function
End Class
