' Main browsing window: a genus list (lbIndex) feeds a species list (lbSpec), and picking either
' one loads its RTF text into RichTextBox1. Picking a species also fills FlowLayoutPanel1 with
' scaled pictures. A name filter built from txtFilter is passed to StartMain.Pi.setfilter, and a
' start filter stored by SetStartFlt before the form loads can preselect a genus and species. The
' two lockEvents flags mute the selection-changed handlers while lists are refilled from code, so
' LbIndexAction and LbSpecAction run only when intended. Glossary lookup, full-text search, web
' search, highlighting and printing all draw on the text selection, txtFind, and the currentGenus
' and currentSpecies fields.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.IO
Imports LfUtilities
Imports System.Drawing.Printing
Imports System.Drawing
Imports log4net

Public Class FEForma1
    ''' <summary>
    ''' Logger is keyed to this class's type, so every log4.Error call in the form is reported under
    ''' FEForma1.
    ''' </summary>
    Private Shared ReadOnly log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private selGlossaryElement As GlossaryElement
    ''' <summary>
    ''' Holds the start of the first highlighted match. HighlightWordsRegExp writes the regex match
    ''' index, and HighlightWords writes the plain Find result, which is -1 when nothing was found.
    ''' </summary>
    Private lFirstMatchPosition As Integer
    ''' <summary>
    ''' Character offset where the next printed page starts. BeginPrint resets it to 0 and each
    ''' PrintPage advances it.
    ''' </summary>
    Private checkPrint As Integer
    ''' <summary>
    ''' Both flags start True so that selection events raised while the form is built and the lists
    ''' are first bound are ignored. FEForma1_Load clears them only at its end.
    ''' </summary>
    Private lockEventsIndex As Boolean = True
    Private lockEventsSpec As Boolean = True
    ''' <summary>
    ''' Set by LbIndexAction. It is the last resort for the web search text when neither txtFind nor
    ''' the selection gives one.
    ''' </summary>
    Private currentGenus As GenusInfo
    ''' <summary>
    ''' Reset to Nothing whenever a new genus is loaded. PictureBoxClick reads its name for the
    ''' picture caption.
    ''' </summary>
    Private currentSpecies As SpecInfo
    ''' <summary>
    ''' Set only by SetStartFlt and cleared at the end of Load, so the start filter is applied once
    ''' per SetStartFlt call.
    ''' </summary>
    Private startFilterFlag As Boolean = False
    Private speciesflt As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs the Load handler again: the window is resized, the genus list refilled, and a pending
    ''' start filter applied.
    ''' </summary>
    Public Sub Reload()
        FEForma1_Load(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Fills the template "$$L$$$M$" in two steps. With l = "Statusmeldung: " and m = "x", the
    ''' first Replace gives "Statusmeldung: $$M$" and the second gives "Statusmeldung: x". The
    ''' result is trimmed before it is shown. A label that itself contains "$$M$" would also be
    ''' replaced in the second step.
    ''' </summary>
    Public Sub setmessage(l As String, m As String)
        Dim msg As String
        msg = Replace("$$L$$$M$", "$$L$", l)
        msg = Replace(msg, "$$M$", m)
        ToolStripStatusLabel2.Text = msg.Trim
    End Sub

    Public Sub setmessage(m As String)
        setmessage("Statusmeldung: ", m)
    End Sub

    Public Sub errmessage(m As String)
        setmessage("Fehlermeldung: ", m)
    End Sub

    Public Sub errmessage(ByRef e As Exception)
        setmessage("Fehlermeldung: ", e.Message)
    End Sub

    Public Sub resetmessage()
        ToolStripStatusLabel2.Text = ""
    End Sub

    ''' <summary>
    ''' Only stores the filters. They take effect when FEForma1_Load runs, so this must be called
    ''' before the form is loaded or before Reload.
    ''' </summary>
    Public Sub SetStartFlt(genusflt As String, speciesflt As String)
        txtFilter.Text = genusflt
        Me.speciesflt = speciesflt
        Me.startFilterFlag = True
    End Sub

    ''' <summary>
    ''' Builds a LIKE expression on PNAME from the trimmed filter text and applies it. Blank text
    ''' falls through to ResetFlt.
    ''' </summary>
    Public Sub SetFlt()
        Dim fltstr As String = txtFilter.Text.Trim
        Dim sqlflt As String
        resetmessage()
        ' If the box was clear, this raises CheckedChanged, which calls SetFlt once more before
        ' this call goes on. An already checked box raises nothing.
        ckFilter.Checked = True
        If fltstr.Length > 0 Then
            Cursor = Cursors.WaitCursor
            ' The lists are hidden and the species list unbound while the filter changes the bound
            ' data. This avoids redraws and stale species rows.
            lbSpec.Hide()
            lbIndex.Hide()
            lbSpec.DataSource = Nothing

            ' Single quotes are doubled so the text stays inside the SQL literal, and % is
            ' appended as the trailing wildcard. "Ros" gives "PNAME LIKE 'Ros%'". "Ros%" first
            ' gives 'Ros%%', and the two "%%" replacements fold it back to 'Ros%'.
            sqlflt = Replace("PNAME LIKE '$$X$%'", "$$X$", fltstr.Replace("'", "''"))
            sqlflt = Replace(sqlflt, "%%", "%")
            sqlflt = Replace(sqlflt, "%%", "%")

            Try
                StartMain.Pi.setfilter(sqlflt)
            Catch ex As Exception
                log4.Error("Error in SetFlt: " & ex.Message)
                errmessage(ex)
            End Try
            ' No genus stays selected after filtering, so the text pane keeps its old content
            ' until the user picks one.
            lbIndex.SelectedIndex = -1
            lbIndex.Show()
            lbSpec.Show()
            Cursor = Cursors.Default
        Else
            ResetFlt()
        End If
    End Sub

    ''' <summary>
    ''' Passes Nothing as the filter to StartMain.Pi.setfilter. The Finally block shows the lists
    ''' again and restores the cursor even when that call throws.
    ''' </summary>
    Public Sub ResetFlt()
        resetmessage()
        Dim nullflt As String = Nothing
        Try
            Cursor = Cursors.WaitCursor
            lbIndex.Hide()
            lbSpec.Hide()
            lbSpec.DataSource = Nothing
            StartMain.Pi.setfilter(nullflt)
        Catch ex As Exception
            log4.Error("Error in ResetFlt: " & ex.Message)
            errmessage(ex)
        Finally
            lbIndex.Show()
            lbSpec.Show()
            Cursor = Cursors.Default
        End Try
        lbIndex.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Places the window at the top-left of the working area of its current screen, at half its
    ''' width and height. A 1920x1040 area gives a 960x520 window.
    ''' </summary>
    Private Sub FEForma1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim w As Integer
        Dim h As Integer
        Cursor = Cursors.WaitCursor
        Me.WindowState = FormWindowState.Normal
        Me.MaximizedBounds = Screen.FromHandle(Me.Handle).WorkingArea
        Me.Location = Me.MaximizedBounds.Location
        w = CInt(Me.MaximizedBounds.Width / 2)
        h = CInt(Me.MaximizedBounds.Height / 2)
        Size = New Size(w, h)
        lockEventsIndex = True
        lockEventsSpec = True
        resetmessage()

        ' The genus list is filled only when the settings report a usable database. Otherwise both
        ' lists stay empty and no selection is made.
        If StartMain.Sett.DBStatusOk Then
            StartMain.Pi.Fillcontrol(lbIndex, "")
            lbIndex.SelectedIndex = -1
            lbSpec.SelectedIndex = -1
        End If
        ' The handlers are still locked here, so the genus selected by the filter has to be loaded
        ' by calling LbIndexAction directly. LbIndexAction then picks the first genus and applies
        ' the species start filter.
        If startFilterFlag Then
            SetFlt()
            LbIndexAction()
        End If
        lockEventsIndex = False
        lockEventsSpec = False
        ' The flag is cleared so a later Reload does not apply the start filter again.
        startFilterFlag = False
        enabledisable()
        Cursor = Cursors.Default
    End Sub

    Private Sub btQuit_Click(sender As Object, e As EventArgs) Handles btQuit.Click
        StartMain.ExitApplication()
    End Sub

    ''' <summary>
    ''' The box is hidden while the text is replaced and cleared before Rtf is set. With showflag
    ''' False it stays hidden afterwards.
    ''' </summary>
    Private Sub loadText(txt As String, Optional showflag As Boolean = True)
        Me.resetmessage()
        RichTextBox1.Hide()
        RichTextBox1.Text = ""

        RichTextBox1.Rtf = txt

        Win32Api.Top(Me.RichTextBox1)
        If showflag Then RichTextBox1.Show()
    End Sub

    ''' <summary>
    ''' Loads the selected genus, rebinds the species list to it, resets the species and pictures,
    ''' and shows the genus text. During a start filter, it then selects the first species that
    ''' matches speciesflt.
    ''' </summary>
    Public Sub LbIndexAction()
        Dim generec As GenusInfo
        Dim genusid As Integer
        Dim genusinfo As String = ""
        Dim idx As Integer
        ' Rebinding lbSpec and setting SelectedIndex to -1 would otherwise start LbSpecAction for
        ' a species that was never chosen.
        lockEventsSpec = True
        resetmessage()
        Try
            ' With no selection the first genus is taken. On an empty list this throws, and the
            ' catch below logs it, leaving the previous text in place.
            If lbIndex.SelectedValue Is Nothing Then lbIndex.SelectedIndex = 0
            genusid = CInt(lbIndex.SelectedValue)
            generec = New GenusInfo(genusid)
            StartMain.Pi.Fillcontrol2(lbSpec, generec.LNameProperty)
            currentGenus = generec
            currentSpecies = Nothing
            initPictureList()
            genusinfo = generec.GenusTextProperty
            loadText(genusinfo)
        Catch ex As Exception
            log4.Error("Error in LbIndexAction: " & ex.Message)
        End Try
        lbSpec.SelectedIndex = -1
        ' Column 3 of each species row is matched after dropping everything up to the first space.
        ' "ROSA CANINA" becomes "CANINA", which starts with the filter "can" once both are
        ' upper-cased, so that row is selected. A name with no space, or whose only space comes
        ' first, is compared whole.
        If startFilterFlag And Not Util.IsEmpty(speciesflt) Then
            idx = 0
            Dim sflt As String = speciesflt.Trim.ToUpper
            For Each gItm As Data.DataRowView In lbSpec.Items
                Dim gStr As String = CStr(gItm(3))
                gStr = gStr.Trim.ToUpper
                Dim spidx As Integer = gStr.IndexOf(" ")
                If spidx > 0 Then gStr = gStr.Substring(spidx).Trim
                If gStr.StartsWith(sflt) Then
                    lbSpec.SelectedIndex = idx
                    ' Species events are locked at this point, so the species is loaded directly.
                    LbSpecAction()
                    Exit For
                End If
                idx = idx + 1
            Next
        End If
        lockEventsSpec = False

    End Sub

    ''' <summary>
    ''' Loads the selected species' text and pictures. With no selection, CInt(Nothing) is 0, so
    ''' nothing is loaded and the current text stays.
    ''' </summary>
    Public Sub LbSpecAction()
        Dim specrec As SpecInfo
        Dim specid As Integer
        Dim specinfo As String = ""
        resetmessage()
        Try
            specid = CInt(lbSpec.SelectedValue)
            If specid > 0 Then
                specrec = New SpecInfo(specid, False)
                currentSpecies = specrec
                specinfo = specrec.SpecTextProperty
                loadText(specinfo)
                loadPict(specrec)
            End If

        Catch ex As Exception
            log4.Error("Error in LbSpecAction: " & ex.Message)
            ' The full exception text, stack included, goes to the status bar here, unlike the
            ' other handlers, which show only the message.
            setmessage("Status Message: ", ex.ToString)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        StartMain.ExitApplication()
    End Sub

    Private Sub GlossaryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GlossaryToolStripMenuItem.Click
        FEForma3.Activate()
        FEForma3.ShowDialog()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBoxLF.ShowDialog()
        AboutBoxLF.Activate()
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument1.BeginPrint
        checkPrint = 0
    End Sub

    ''' <summary>
    ''' The value returned by Win32Api.Print becomes the start offset of the next page. Another page
    ''' is requested while that offset is still below the text length.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        checkPrint = Win32Api.Print(RichTextBox1, checkPrint, RichTextBox1.TextLength, e)

        If (checkPrint < RichTextBox1.TextLength) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        ' Mono's preview leaves its own controller on the document; it is put back so that the next
        ' print goes to the printer.
        Dim controller As PrintController = PrintDocument1.PrintController
        PrintPreviewDialog1.ShowDialog()
        PrintDocument1.PrintController = controller
    End Sub

    ''' <summary>
    ''' Printing starts only when the user confirms the dialog. Any settings chosen there apply to
    ''' PrintDocument1 before Print is called.
    ''' </summary>
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles PrintToolStripMenuItem.Click
        Dim result As DialogResult = PrintDialog1.ShowDialog()
        If (result = DialogResult.OK) Then
            PrintDocument1.Print()
        End If
    End Sub

    Private Sub PageSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PageSetupToolStripMenuItem.Click
        PageSetupDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Turning the box on or off is enough to apply or remove the filter. SetFlt itself calls
    ''' ResetFlt when txtFilter is blank.
    ''' </summary>
    Private Sub ckFilter_CheckedChanged(sender As Object, e As EventArgs) Handles ckFilter.CheckedChanged
        If ckFilter.Checked Then
            SetFlt()
        Else
            ResetFlt()
        End If
    End Sub

    Private Sub GlossaryToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        Try
            FEForma3.Activate()
        Catch ex As Exception
            log4.Error("Error in GlossaryToolStripMenuItem1_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The untrimmed length is tested here. Text of only spaces therefore reaches SetFlt, which
    ''' trims it and calls ResetFlt instead.
    ''' </summary>
    Private Sub btSetFilter_Click(sender As Object, e As EventArgs) Handles btSetFilter.Click
        If txtFilter.Text.Length > 0 Then
            If ckFilter.Checked = False Then
                ckFilter.Checked = True
            End If
            SetFlt()
        Else
            ResetFlt()
        End If
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem1.Click
        ' The PDF is opened through the shell with the program registered for it.
        Dim readmedoc As String = StartMain.Sett.getRscPath("readme.pdf")
        Process.Start(readmedoc)
    End Sub

    Private Sub HomePageStripMenuItem_Click(sender As Object, e As EventArgs) Handles HomePageStripMenuItem.Click
        Dim winurl As String = "https://www.flora-download.example/downloads.html"
        Process.Start(winurl)
    End Sub

    Private Sub DeleteCacheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteCacheToolStripMenuItem.Click
        ' Only sets the setting flag. Nothing is deleted by this handler.
        StartMain.Sett.DeleteCache = True
    End Sub

    Private Sub StartBratatorFitschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartBratatorFitschenToolStripMenuItem.Click
        ' Starts an external program from the program directory with empty extra arguments.
        StartMain.ExecCmd(Path.Combine(StartMain.Sett.PRGDir, StartMain.Sett.OrigPrg), "", "")
    End Sub

    ''' <summary>
    ''' Searches the rows for a matching ID column and selects that row. Selecting raises
    ''' SelectedIndexChanged, which loads the genus when events are unlocked. An unknown id leaves
    ''' the selection unchanged.
    ''' </summary>
    Private Sub locateInlbIndex(id As Integer)
        For pos As Integer = 0 To lbIndex.Items.Count - 1
            If CType(CType(lbIndex.Items(pos), Data.DataRowView).Item("ID"), Integer) = id Then
                lbIndex.SelectedIndex = pos
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same search over the species rows. The row found is loaded through
    ''' lbSpec_SelectedIndexChanged.
    ''' </summary>
    Private Sub locateInlbSpec(id As Integer)
        For pos As Integer = 0 To lbSpec.Items.Count - 1
            If CType(CType(lbSpec.Items(pos), Data.DataRowView).Item("ID"), Integer) = id Then
                lbSpec.SelectedIndex = pos
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Glossary entries are looked up by their text. A genus hit selects that genus. A species hit
    ''' first selects its genus, which rebinds lbSpec through the index event, and only then selects
    ''' the species, so the order of the two locate calls matters.
    ''' </summary>
    Private Sub cbSearchresult_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSearchresult.SelectedIndexChanged
        Dim obj As Object = cbSearchresult.SelectedItem
        If TypeOf obj Is GlossaryElement Then
            LookupGlossary(obj.ToString, False)
        ElseIf TypeOf obj Is FullTextIndexItem Then
            Dim ftiItem As FullTextIndexItem = CType(obj, FullTextIndexItem)
            If StartMain.Pi.IsGenus(ftiItem.IdProperty) Then
                locateInlbIndex(ftiItem.IdProperty)
            Else
                Dim genusid As Integer
                genusid = StartMain.Pi.GetGenusId(ftiItem.LatnameProperty)
                ' A species whose genus id is not positive is ignored, and the selection stays as
                ' it was.
                If genusid > 0 Then
                    locateInlbIndex(genusid)
                    locateInlbSpec(ftiItem.IdProperty)
                End If
            End If
        Else
            MsgBox("tbd")
        End If
    End Sub

    Private Sub txtInfo_DoubleClick(sender As Object, e As EventArgs)
        If Not selGlossaryElement Is Nothing Then
            FEForma3.SelGlossaryElementProperty = selGlossaryElement
            FEForma3.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Runs the genus load only for changes that are not made while events are locked. It then
    ''' updates the button states, since the current genus feeds the web search text.
    ''' </summary>
    Private Sub lbIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbIndex.SelectedIndexChanged
        If Not lockEventsIndex Then
            LbIndexAction()
            enabledisable()
        End If
    End Sub

    Private Sub lbSpec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbSpec.SelectedIndexChanged
        If Not lockEventsSpec Then
            LbSpecAction()
            enabledisable()
        End If
    End Sub

    ''' <summary>
    ''' The abbreviation text is loaded into the shared FEInfo window and shown without a dialog, at
    ''' a fixed size of 850x600.
    ''' </summary>
    Private Sub AbkürzungenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbkürzungenToolStripMenuItem.Click
        Dim fteWinSize As Size
        fteWinSize = New Size(850, 600)

        FEInfo.TxtProperty = StartMain.GetAbkAllText
        FEInfo.Text = "Abkürzungen"
        FEInfo.Size = fteWinSize
        FEInfo.Show()

    End Sub

    ''' <summary>
    ''' Each of these viewers reuses the one FEWeb window. The local file path is turned into a Uri,
    ''' navigation is switched off so the image cannot be left, and the window is sized before it is
    ''' shown.
    ''' </summary>
    Private Sub RegionenImGebietDerFloraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RegionenImGebietDerFloraToolStripMenuItem.Click
        Dim fteWinSize As Size
        Dim weburl As String
        fteWinSize = New Size(650, 700)
        weburl = System.IO.Path.Combine(StartMain.Sett.PRGDir, "karte1.gif")
        FEWeb.Text = "Regionen im Gebiet der Flora"
        FEWeb.WebBrowser1.Url = New System.Uri(weburl)
        FEWeb.WebBrowser1.AllowNavigation = False
        FEWeb.HideButtons()
        FEWeb.Size = fteWinSize
        FEWeb.Show()
        FEWeb.Activate()
    End Sub

    Private Sub KarteZumGebietDerFloraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KarteZumGebietDerFloraToolStripMenuItem.Click
        Dim fteWinSize As Size
        Dim weburl As String
        fteWinSize = New Size(680, 730)
        weburl = System.IO.Path.Combine(StartMain.Sett.PRGDir, "karte2.gif")
        FEWeb.Text = "Karte zum Gebiet der Flora"
        FEWeb.WebBrowser1.Url = New System.Uri(weburl)
        FEWeb.WebBrowser1.AllowNavigation = False
        FEWeb.HideButtons()
        FEWeb.Size = fteWinSize
        FEWeb.Show()
        FEWeb.Activate()
    End Sub

    Private Sub QuellennachweisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuellennachweisToolStripMenuItem.Click
        Dim fteWinSize As Size
        Dim weburl As String
        fteWinSize = New Size(900, 700)
        weburl = System.IO.Path.Combine(StartMain.Sett.PRGDir, "hilfen\inf_Quellennachweis.htm")
        FEWeb.Text = "Quellennachweis"
        FEWeb.WebBrowser1.Url = New System.Uri(weburl)
        FEWeb.WebBrowser1.AllowNavigation = False
        FEWeb.HideButtons()
        FEWeb.Size = fteWinSize
        FEWeb.Show()
        FEWeb.Activate()
    End Sub

    ''' <summary>
    ''' Navigation stays on here so links in the page work. HideButtons then ShowButtons leaves the
    ''' buttons visible.
    ''' </summary>
    Private Sub IntroductionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IntroductionToolStripMenuItem.Click
        Dim fteWinSize As Size
        Dim weburl As String
        fteWinSize = New Size(900, 700)
        weburl = System.IO.Path.Combine(StartMain.Sett.PRGDir, "hilfen\inf_vorwort.htm")
        FEWeb.Text = "Vorwort"
        FEWeb.WebBrowser1.Url = New System.Uri(weburl)
        FEWeb.WebBrowser1.AllowNavigation = True
        FEWeb.HideButtons()
        FEWeb.ShowButtons()
        FEWeb.Size = fteWinSize
        FEWeb.Show()
        FEWeb.Activate()
    End Sub

    Private Sub ImpressumToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpressumToolStripMenuItem.Click
        Dim fteWinSize As Size
        Dim weburl As String
        fteWinSize = New Size(900, 700)
        weburl = System.IO.Path.Combine(StartMain.Sett.PRGDir, "hilfen\inf_impressum.htm")
        FEWeb.Text = "Impressum Bratator-Fitchen. Die Flora von Deutschland interaktiv"
        FEWeb.WebBrowser1.Url = New System.Uri(weburl)
        FEWeb.WebBrowser1.AllowNavigation = True
        FEWeb.HideButtons()
        FEWeb.ShowButtons()
        FEWeb.Size = fteWinSize
        FEWeb.Show()
        FEWeb.Activate()
    End Sub

#Region "Picture Methods"

    ''' <summary>
    ''' Loads the image file, fits it into the panel less a 12 pixel margin, and assigns the copy to
    ''' pb. The larger of the two ratios is used so both sides fit. A 2000x1000 image in a 512x312
    ''' panel gives ratios 4 and 3.33, so scale 4 gives 500x250. Images that already fit are copied
    ''' at full size. A missing file clears the picture.
    ''' </summary>
    Private Sub autosizeImage(b As SpecInfo.Bild, ByRef pb As PictureBox)
        Dim imgFileName = Path.Combine(StartMain.Sett.ArtBildDir, b.Name)
        If File.Exists(imgFileName) Then
            Dim img As Bitmap = Nothing
            Try
                img = CType(Bitmap.FromFile(imgFileName), Bitmap)
            Catch ex As Exception
                log4.Error("Error in autosizeImage: " & ex.Message)
                MsgBox(ex.Message)
                ' On a load error the box keeps whatever image it had, and the user sees a message
                ' box.
                Return
            End Try
            Dim scaleW As Double
            Dim scaleH As Double
            Dim scale As Double
            scaleW = img.Width / (FlowLayoutPanel1.Width - 12)
            scaleH = img.Height / (FlowLayoutPanel1.Height - 12)

            Dim bm As Bitmap
            If scaleW > 1 Or scaleH > 1 Then
                If scaleW > scaleH Then
                    scale = scaleW
                Else
                    scale = scaleH
                End If
                bm = New Bitmap(CType(img.Width / scale, Integer), CType(img.Height / scale, Integer))
                bm.SetResolution(img.HorizontalResolution, img.VerticalResolution)
                Dim g As Graphics = Graphics.FromImage(bm)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, New Rectangle(0, 0, CType(img.Width / scale, Integer), CType(img.Height / scale, Integer)),
                               0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
                Util.DisposeIfNotNull(g)
            Else
                bm = New Bitmap(img.Width, img.Height)
                bm.SetResolution(img.HorizontalResolution, img.VerticalResolution)
                Dim g As Graphics = Graphics.FromImage(bm)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height),
                               0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
                Util.DisposeIfNotNull(g)
            End If
            ' The source bitmap is disposed once it has been drawn into bm, so only the copy is
            ' kept in the picture box.
            Util.DisposeIfNotNull(img)
            pb.Image = bm
        Else
            pb.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Takes a copy of the picture boxes before Clear removes them from the panel. Each image and
    ''' box is then disposed, because removing a control does not free it.
    ''' </summary>
    Private Sub initPictureList()
        Dim oldpbs = FlowLayoutPanel1.Controls.OfType(Of PictureBox).ToList
        FlowLayoutPanel1.Controls.Clear()
        For Each pb In oldpbs
            Util.DisposeIfNotNull(pb.Image)
            pb.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Opens the clicked picture in FEPict with a caption built from the current species name. A
    ''' Fundort of two characters or fewer, or a Datum of four characters or fewer, counts as
    ''' absent. Fundort "Alpen" with Datum "" gives "Name (Alpen)".
    ''' </summary>
    Private Sub PictureBoxClick(sender As Object, e As EventArgs)
        Dim pb As PictureBox = CType(sender, PictureBox)
        Try
            Dim b As SpecInfo.Bild = CType(pb.Tag, SpecInfo.Bild)
            Dim imgFileName = Path.Combine(StartMain.Sett.ArtBildDir, b.Name)
            Dim caption As String
            If b.Fundort.Length <= 2 And b.Datum.Length <= 4 Then
                caption = currentSpecies.LnameProperty
            ElseIf b.Datum.Length <= 4 Then
                caption = currentSpecies.LnameProperty & " (" & b.Fundort & ")"
            ElseIf b.Fundort.Length <= 2 Then
                caption = currentSpecies.LnameProperty & " (" & b.Datum & ")"
            Else
                caption = currentSpecies.LnameProperty & " (" & b.Fundort & "; " & b.Datum & ")"
            End If
            Try
                ' Any open picture window is closed first. An error while closing is only logged,
                ' so the new picture is still shown.
                FEPict.Close()
            Catch ex As Exception
                log4.Error("Error in PictureBoxClick: " & ex.Message)
            End Try
            FEPict.SetPic(imgFileName, caption, 100, True)
            FEPict.Show()
            FEPict.Activate()
        Catch ex As Exception
            log4.Error("Error in PictureBoxClick: " & ex.Message)
            errmessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Bild record is kept in Tag so PictureBoxClick can find the file and caption data again.
    ''' </summary>
    Private Sub addPicture2List(b As SpecInfo.Bild)
        Dim pb As New PictureBox
        pb.Tag = b
        pb.SizeMode = PictureBoxSizeMode.AutoSize
        pb.BorderStyle = BorderStyle.None
        autosizeImage(b, pb)
        AddHandler pb.Click, New EventHandler(AddressOf PictureBoxClick)
        FlowLayoutPanel1.Controls.Add(pb)
    End Sub

    ''' <summary>
    ''' Clears the old pictures before adding one box per entry of the species' picture list, in
    ''' list order.
    ''' </summary>
    Private Sub loadPict(si As SpecInfo)
        initPictureList()
        For Each imagefilebuild As SpecInfo.Bild In si.BildListeProperty
            addPicture2List(imagefilebuild)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' An empty term makes LookupGlossary use the current selection first and fall back to txtFind.
    ''' </summary>
    Private Sub Richtextbox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles RichTextBox1.MouseDoubleClick
        LookupGlossary("", True)
    End Sub

    ''' <summary>
    ''' Tries, in order: the pattern from lf_getRegExp, plain Find of the text, the regex again, and
    ''' finally Find of the longest word. Each plain match gets lColor as its back colour, and the
    ''' count of coloured matches is returned. The selection is restored at the end.
    ''' </summary>
    Public Function HighlightWords(ByRef rtb As RichTextBox, sFindString As String, lColor As Color) As Integer
        ' ' HighlightWords
        ' ' Highlights words in the control
        ' ' rtb = The actual RichText Object
        ' ' sFindString = String to find and highlight
        ' ' lColor = the highlight color to use
        Dim lStart As Long
        Dim lSelLength As Long
        Dim lFindRtn As Integer
        Dim lNextStart As Integer
        Dim lLen As Long
        Dim iret As Integer
        Dim p As String = LFUtil.lf_getRegExp(sFindString)
        iret = HighlightWordsRegExp(rtb, p, lColor)
        If iret > 0 Then
            HighlightWords = iret
            Exit Function
        End If

        iret = 0

        ' ' Save the start & length of the current selection
        lStart = rtb.SelectionStart
        lSelLength = rtb.SelectionLength

        ' ' Find the word in the text
        lFindRtn = rtb.Find(sFindString, 0, RichTextBoxFinds.NoHighlight)
        If lFindRtn < 0 Then
            p = LFUtil.lf_getRegExp(sFindString)
            iret = HighlightWordsRegExp(rtb, p, lColor)
            If iret > 0 Then
                HighlightWords = iret
                Exit Function
            End If
        End If
        If lFindRtn < 0 Then
            ' The last fallback searches only for the longest word of the text, so a phrase that
            ' is not found as a whole can still be marked.
            sFindString = LFUtil.lf_getLongestWord(sFindString)
            lFindRtn = rtb.Find(sFindString, 0, RichTextBoxFinds.NoHighlight)
        End If
        lFirstMatchPosition = lFindRtn

        ' ' Get the string length
        lLen = Len(sFindString)

        ' ' RTB finds the string automatically.
        ' ' lFindRtn is the return start position of the string.

        ' ' Loop while it finds the string
        While (lFindRtn > -1)
            ' Each pass counts one match. The next search starts after it, so matches never
            ' overlap.
            iret = iret + 1

            ' ' Select the word that was found
            rtb.SelectionStart = lFindRtn
            ' The selection covers the match.
            rtb.SelectionLength = lLen

            ' ' Set the color for highlighting
            rtb.SelectionBackColor = lColor

            ' ' Get the position of the next available word
            lNextStart = lFindRtn + lLen

            ' ' Find the next word... Repeat until no more words are found.
            lFindRtn = rtb.Find(sFindString, lNextStart, RichTextBoxFinds.NoHighlight)
        End While

        ' ' Restore the original selections
        rtb.SelectionStart = lStart
        rtb.SelectionLength = lSelLength

        HighlightWords = iret
    End Function

    ''' <summary>
    ''' Matches p against RichTextBox1.Text with accented letters mapped one-for-one to plain ones,
    ''' so "Blüte" is searched as "Blute" while the indexes still line up with the control's text.
    ''' Every match is coloured and counted. Note that the text and the coloured selection come from
    ''' RichTextBox1, while rtb is used only to save and restore the selection.
    ''' </summary>
    Public Function HighlightWordsRegExp(ByRef rtb As RichTextBox, p As String, lColor As Color) As Integer
        Dim iret As Integer = 0
        Dim s As String
        Dim lStart As Long
        Dim lSelLength As Long
        Dim matches As MatchCollection

        s = RichTextBox1.Text
        s = LFUtil.lf_Translate(s, "üöäÜÖÄéàèÉÀÈáéúí", "uoaUOAeaeEAEaeui", 1, CompareMethod.Text)
        ' ' Save the start & length of the current selection
        lStart = rtb.SelectionStart
        lSelLength = rtb.SelectionLength

        Try
            Dim re As New Regex(p, RegexOptions.IgnoreCase + RegexOptions.Multiline)
            matches = re.Matches(s)
            ' With no matches, Item(0) throws. The catch logs it, shows an error message and
            ' returns 0, which sends HighlightWords on to plain Find.
            lFirstMatchPosition = matches.Item(0).Index
            For Each m As Match In matches
                RichTextBox1.Select(m.Index, m.Length)
                RichTextBox1.SelectionBackColor = lColor
                iret = iret + 1
            Next
        Catch ex As Exception
            log4.Error("Error in HighlightWordsRegExp: " & ex.Message)
            errmessage(ex.Message)
        End Try
        rtb.SelectionStart = lStart
        rtb.SelectionLength = lSelLength
        Return iret
    End Function

    ''' <summary>
    ''' The glossary form is closed first, then reopened with the element set, so it shows that
    ''' entry even if it was already open.
    ''' </summary>
    Private Sub showGlossary(ge As GlossaryElement)
        FEForma3.Close()

        FEForma3.SelGlossaryElementProperty = ge
        FEForma3.Show()
        FEForma3.Activate()
        setmessage("Glossar: ", "zeige " & ge.ToString)
    End Sub

    ''' <summary>
    ''' An empty argument uses the selected text. If both are empty nothing happens. Otherwise the
    ''' text goes to StartMain.Gl.SetFilter and SetFilterOn before the glossary form is reopened.
    ''' </summary>
    Private Sub showGlossary(Optional t As String = "")
        If Util.IsEmpty(t) Then t = RichTextBox1.SelectedText
        If t.Length > 0 Then
            StartMain.Gl.SetFilter(t)
            StartMain.Gl.SetFilterOn()
            FEForma3.Close()
            FEForma3.Show()
            FEForma3.Activate()
            setmessage("Glossar: ", "zeige " & t)
        End If
    End Sub

    ''' <summary>
    ''' Takes the words from txtFind, each passed through AlltrimSet("*?"). If the joined result
    ''' still contains * or ?, it is dropped. The selected text is used next, wrapped in double
    ''' quotes, and with googleFlag the species name, then the genus name. Nothing is returned when
    ''' every source is empty.
    ''' </summary>
    Private Function getSearchText(Optional googleFlag As Boolean = False) As String
        Dim txt As String = txtFind.Text
        Dim ret As String = ""
        If Not Util.IsEmpty(txt) Then
            Dim parts() As String = txt.Split(" "c)
            Dim w As String
            For i As Integer = 0 To parts.Length - 1
                w = parts(i)
                ret &= " " & w.AlltrimSet("*?")
            Next
            ret = ret.Trim
            If ret.Contains("*") Or ret.Contains("?") Then ret = Nothing
        End If
        If Util.IsEmpty(ret) Then
            ret = RichTextBox1.SelectedText
            If Not ret.IsEmpty Then
                ret = Chr(34) & ret & Chr(34)
            End If
        End If
        If Util.IsEmpty(ret) And googleFlag Then
            ret = currentSpecies?.LnameProperty
            If Util.IsEmpty(ret) Then ret = currentGenus?.LNameProperty
        End If
        Return ret?.Trim
    End Function

    ''' <summary>
    ''' The quotes added by getSearchText are stripped. The whole text is searched, then its first
    ''' word. If both fail, the glossary is opened filtered on the first two characters, so
    ''' "Blattrand" becomes "Bl". The button is enabled only when getSearchText gives text, as
    ''' enabledisable arranges.
    ''' </summary>
    Private Sub btGlossary_Click(sender As Object, e As EventArgs) Handles btGlossary.Click
        Dim obj As GlossaryElement = Nothing

        Dim t As String = getSearchText()
        If t.StartsWith(Chr(34)) And t.EndsWith(Chr(34)) Then
            t = t.Substring(1, t.Length - 2)
        End If
        If t.Trim.Length > 0 Then obj = StartMain.Gl.Search(t)
        If obj Is Nothing Then
            Dim suchterms() As String
            suchterms = t.Split(" "c)
            If suchterms(0).Trim.Length > 0 Then obj = StartMain.Gl.Search(suchterms(0).Trim)
        End If
        If obj Is Nothing Then
            t = Microsoft.VisualBasic.Strings.Left(t, 2)
            showGlossary(t)
        Else
            showGlossary(obj)
        End If
    End Sub

    ''' <summary>
    ''' Uses the given term, else the selection, else the trimmed txtFind text. It reports the
    ''' result in the status bar and opens the entry when one is found.
    ''' </summary>
    Private Function LookupGlossary(Optional term As String = "", Optional fillCBFlag As Boolean = True) As Boolean

        Dim t As String
        Dim obj As GlossaryElement = Nothing
        Dim suchterms(1) As String
        If Util.IsEmpty(term) Then t = RichTextBox1.SelectedText Else t = term
        If LFUtil.lf_IsEmpty(t) Then
            t = Trim(txtFind.Text)
        End If

        If t.Trim.Length > 0 Then obj = StartMain.Gl.Search(t)
        If obj Is Nothing Then
            setmessage("Glossar: ", "Nichts gefunden für /" & t & "/")
        Else
            setmessage("Glossary: ", "-> /" & obj.ToString & "/")
            showGlossary(obj)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Acts only on whichever of the three text controls has focus. Paste leaves out RichTextBox1,
    ''' since its content comes from loadText.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If RichTextBox1.Focused Then
            RichTextBox1.Copy()
        ElseIf txtFind.Focused Then
            txtFind.Copy()
        ElseIf txtFilter.Focused Then
            txtFilter.Copy()
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        If txtFind.Focused Then
            txtFind.Paste()
        ElseIf txtFilter.Focused Then
            txtFilter.Paste()
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        If RichTextBox1.Focused Then
            RichTextBox1.SelectAll()
        ElseIf txtFind.Focused Then
            txtFind.SelectAll()
        ElseIf txtFilter.Focused Then
            txtFilter.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Uses the search text with the species and genus fallbacks, handing it to the command as
    ''' ParProperty. With no text at all, nothing runs.
    ''' </summary>
    Private Sub btGoogle_Click(sender As Object, e As EventArgs) Handles btGoogle.Click
        Dim googleurl As UserCmd = New UserCmd("Google", "GOOGLE", "LINK", "http://www.google.ch/search?q=xxPx")
        Dim snam As String = getSearchText(True)
        If Not LFUtil.lf_IsEmpty(snam) Then
            googleurl.ParProperty = snam
            googleurl.ExecUserCmd()
        End If
    End Sub

    ''' <summary>
    ''' The cursor is reset after Export returns. If Export throws, the wait cursor stays.
    ''' </summary>
    Private Sub ExportBilddatenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportBilddatenToolStripMenuItem.Click
        Dim exp = New ExportPictureData("bratatorpic.csv")
        setmessage("Export Bild Informationen...")
        Cursor = Cursors.WaitCursor
        exp.Export()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The window is sized to the working area by setting its bounds directly, not by setting
    ''' WindowState to Maximized, so it stays a normal, movable window.
    ''' </summary>
    Private Sub MaximizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MaximizeToolStripMenuItem.Click
        Me.MaximizedBounds = Screen.FromHandle(Me.Handle).WorkingArea
        Me.Location = Me.MaximizedBounds.Location
        Me.Size = Me.MaximizedBounds.Size
    End Sub

    Private Sub MinimizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MinimizeToolStripMenuItem.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Same placement and half-size rule as FEForma1_Load.
    ''' </summary>
    Private Sub SmallToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SmallToolStripMenuItem.Click
        Dim w As Integer
        Dim h As Integer
        Me.WindowState = FormWindowState.Normal
        Me.MaximizedBounds = Screen.FromHandle(Me.Handle).WorkingArea
        Me.Location = Me.MaximizedBounds.Location
        w = CInt(Me.MaximizedBounds.Width / 2)
        h = CInt(Me.MaximizedBounds.Height / 2)
        Size = New Size(w, h)
    End Sub

    ''' <summary>
    ''' The full-text index is built on the first search only and kept in StartMain for later
    ''' searches. The results replace the combo box items, and the box is disabled when nothing is
    ''' found.
    ''' </summary>
    Private Sub btSearch_Click(sender As Object, e As EventArgs) Handles btSearch.Click
        Cursor = Cursors.WaitCursor
        If StartMain.Fulltxtidx Is Nothing Then
            cbSearchresult.Text = "Index wird gebildet ..."
            StartMain.Fulltxtidx = New FullTextIndex(StartMain.Stopwords, StartMain.MinWordLength)
        End If
        StartMain.Fulltxtidx.Search(txtFind.Text)
        cbSearchresult.Items.Clear()
        If StartMain.Fulltxtidx.Searchresult.Count > 0 Then
            Dim ftiItems(StartMain.Fulltxtidx.Searchresult.Count - 1) As FullTextIndexItem
            StartMain.Fulltxtidx.Searchresult.Values.CopyTo(ftiItems, 0)
            cbSearchresult.Items.AddRange(ftiItems)
            cbSearchresult.Text = CStr(StartMain.Fulltxtidx.Searchresult.Count) & " gefunden"
            cbSearchresult.Enabled = True
        Else
            cbSearchresult.Text = "nichts gefunden"
            cbSearchresult.Enabled = False
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each button is enabled only when it would get search text, checked with the same fallbacks
    ''' its click handler uses. Google also counts the species and genus names.
    ''' </summary>
    Private Sub enabledisable()
        If LFUtil.lf_IsEmpty(getSearchText(False)) Then
            btGlossary.Enabled = False
        Else
            btGlossary.Enabled = True
        End If
        If LFUtil.lf_IsEmpty(getSearchText(True)) Then
            btGoogle.Enabled = False
        Else
            btGoogle.Enabled = True
        End If

    End Sub

    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        enabledisable()
    End Sub

    Private Sub RichTextBox1_SelectionChanged(sender As Object, e As EventArgs) Handles RichTextBox1.SelectionChanged
        enabledisable()
    End Sub

    ''' <summary>
    ''' A failure in the settings dialog is only logged. The form is still activated afterwards.
    ''' </summary>
    Private Sub EinstellungenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenToolStripMenuItem.Click
        Try
            FEForma4.ShowDialog()
        Catch ex As Exception
            log4.Error("Error in EinstellungenToolStripMenuItem_Click: " & ex.Message)
        End Try
        FEForma4.Activate()
    End Sub

    Private Sub ProgramToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProgramToolStripMenuItem.Click
        ' Opens the folder in the Windows file manager. The same pattern is used for the program
        ' data and user data folders.
        Process.Start("explorer.exe", StartMain.Sett.HomeDir)
    End Sub

    Private Sub ProgrammDatenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProgrammDatenToolStripMenuItem.Click
        Process.Start("explorer.exe", StartMain.PrgDataDir)
    End Sub

    Private Sub UserDatenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserDatenToolStripMenuItem.Click
        Process.Start("explorer.exe", StartMain.UserDataDir)
    End Sub
End Class
