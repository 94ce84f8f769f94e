<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEForma1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FEForma1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btGoogle = New System.Windows.Forms.Button()
        Me.btGlossary = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.cbSearchresult = New System.Windows.Forms.ComboBox()
        Me.btSearch = New System.Windows.Forms.Button()
        Me.btQuit = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.lbIndex = New System.Windows.Forms.ListBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammVerzeichnisseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammDatenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserDatenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportBilddatenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteCacheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartBratatorFitschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IntroductionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuellennachweisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpressumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbkürzungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegionenImGebietDerFloraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KarteZumGebietDerFloraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GlossaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaximizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinimizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SmallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.HomePageStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbSpec = New System.Windows.Forms.ListBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.ckFilter = New System.Windows.Forms.CheckBox()
        Me.lbFilter = New System.Windows.Forms.Label()
        Me.btSetFilter = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.btGoogle)
        Me.GroupBox1.Controls.Add(Me.btGlossary)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.txtFind)
        Me.GroupBox1.Controls.Add(Me.cbSearchresult)
        Me.GroupBox1.Controls.Add(Me.btSearch)
        Me.GroupBox1.Controls.Add(Me.btQuit)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, resources.GetString("GroupBox1.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, CType(resources.GetObject("GroupBox1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'btGoogle
        '
        resources.ApplyResources(Me.btGoogle, "btGoogle")
        Me.HelpProvider1.SetHelpKeyword(Me.btGoogle, resources.GetString("btGoogle.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.btGoogle, CType(resources.GetObject("btGoogle.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.btGoogle.Name = "btGoogle"
        Me.HelpProvider1.SetShowHelp(Me.btGoogle, CType(resources.GetObject("btGoogle.ShowHelp"), Boolean))
        Me.btGoogle.UseVisualStyleBackColor = True
        '
        'btGlossary
        '
        resources.ApplyResources(Me.btGlossary, "btGlossary")
        Me.HelpProvider1.SetHelpKeyword(Me.btGlossary, resources.GetString("btGlossary.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.btGlossary, CType(resources.GetObject("btGlossary.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.btGlossary.Name = "btGlossary"
        Me.HelpProvider1.SetShowHelp(Me.btGlossary, CType(resources.GetObject("btGlossary.ShowHelp"), Boolean))
        Me.btGlossary.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtFind
        '
        resources.ApplyResources(Me.txtFind, "txtFind")
        Me.HelpProvider1.SetHelpKeyword(Me.txtFind, resources.GetString("txtFind.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.txtFind, CType(resources.GetObject("txtFind.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.txtFind.Name = "txtFind"
        Me.HelpProvider1.SetShowHelp(Me.txtFind, CType(resources.GetObject("txtFind.ShowHelp"), Boolean))
        '
        'cbSearchresult
        '
        Me.cbSearchresult.DropDownWidth = 400
        resources.ApplyResources(Me.cbSearchresult, "cbSearchresult")
        Me.cbSearchresult.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cbSearchresult, resources.GetString("cbSearchresult.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.cbSearchresult, CType(resources.GetObject("cbSearchresult.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.cbSearchresult.Name = "cbSearchresult"
        Me.HelpProvider1.SetShowHelp(Me.cbSearchresult, CType(resources.GetObject("cbSearchresult.ShowHelp"), Boolean))
        Me.cbSearchresult.Sorted = True
        '
        'btSearch
        '
        Me.HelpProvider1.SetHelpKeyword(Me.btSearch, resources.GetString("btSearch.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.btSearch, CType(resources.GetObject("btSearch.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.btSearch, "btSearch")
        Me.btSearch.Name = "btSearch"
        Me.HelpProvider1.SetShowHelp(Me.btSearch, CType(resources.GetObject("btSearch.ShowHelp"), Boolean))
        Me.btSearch.UseVisualStyleBackColor = True
        '
        'btQuit
        '
        resources.ApplyResources(Me.btQuit, "btQuit")
        Me.HelpProvider1.SetHelpKeyword(Me.btQuit, resources.GetString("btQuit.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.btQuit, CType(resources.GetObject("btQuit.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.btQuit.Name = "btQuit"
        Me.HelpProvider1.SetShowHelp(Me.btQuit, CType(resources.GetObject("btQuit.ShowHelp"), Boolean))
        Me.btQuit.UseVisualStyleBackColor = True
        '
        'lbIndex
        '
        resources.ApplyResources(Me.lbIndex, "lbIndex")
        Me.HelpProvider1.SetHelpKeyword(Me.lbIndex, resources.GetString("lbIndex.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.lbIndex, CType(resources.GetObject("lbIndex.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.lbIndex.Name = "lbIndex"
        Me.HelpProvider1.SetShowHelp(Me.lbIndex, CType(resources.GetObject("lbIndex.ShowHelp"), Boolean))
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.TextToolStripMenuItem, Me.WindowToolStripMenuItem, Me.HelpToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSeparator, Me.PageSetupToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator5, Me.ProgrammVerzeichnisseToolStripMenuItem, Me.EinstellungenToolStripMenuItem, Me.ExportBilddatenToolStripMenuItem, Me.DeleteCacheToolStripMenuItem, Me.StartBratatorFitschenToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'PageSetupToolStripMenuItem
        '
        Me.PageSetupToolStripMenuItem.Name = "PageSetupToolStripMenuItem"
        resources.ApplyResources(Me.PageSetupToolStripMenuItem, "PageSetupToolStripMenuItem")
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        resources.ApplyResources(Me.PrintPreviewToolStripMenuItem, "PrintPreviewToolStripMenuItem")
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        resources.ApplyResources(Me.PrintToolStripMenuItem, "PrintToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'EinstellungenToolStripMenuItem
        '
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        resources.ApplyResources(Me.EinstellungenToolStripMenuItem, "EinstellungenToolStripMenuItem")
        '
        'ExportBilddatenToolStripMenuItem
        '
        Me.ExportBilddatenToolStripMenuItem.Name = "ExportBilddatenToolStripMenuItem"
        resources.ApplyResources(Me.ExportBilddatenToolStripMenuItem, "ExportBilddatenToolStripMenuItem")
        '
        'DeleteCacheToolStripMenuItem
        '
        Me.DeleteCacheToolStripMenuItem.Name = "DeleteCacheToolStripMenuItem"
        resources.ApplyResources(Me.DeleteCacheToolStripMenuItem, "DeleteCacheToolStripMenuItem")
        '
        'StartBratatorFitschenToolStripMenuItem
        '
        Me.StartBratatorFitschenToolStripMenuItem.Name = "StartBratatorFitschenToolStripMenuItem"
        resources.ApplyResources(Me.StartBratatorFitschenToolStripMenuItem, "StartBratatorFitschenToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'ProgrammVerzeichnisseToolStripMenuItem
        '
        Me.ProgrammVerzeichnisseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgramToolStripMenuItem, Me.ProgrammDatenToolStripMenuItem, Me.UserDatenToolStripMenuItem})
        Me.ProgrammVerzeichnisseToolStripMenuItem.Name = "ProgrammVerzeichnisseToolStripMenuItem"
        resources.ApplyResources(Me.ProgrammVerzeichnisseToolStripMenuItem, "ProgrammVerzeichnisseToolStripMenuItem")
        '
        'ProgramToolStripMenuItem
        '
        Me.ProgramToolStripMenuItem.Name = "ProgramToolStripMenuItem"
        resources.ApplyResources(Me.ProgramToolStripMenuItem, "ProgramToolStripMenuItem")
        '
        'ProgrammDatenToolStripMenuItem
        '
        Me.ProgrammDatenToolStripMenuItem.Name = "ProgrammDatenToolStripMenuItem"
        resources.ApplyResources(Me.ProgrammDatenToolStripMenuItem, "ProgrammDatenToolStripMenuItem")
        '
        'UserDatenToolStripMenuItem
        '
        Me.UserDatenToolStripMenuItem.Name = "UserDatenToolStripMenuItem"
        resources.ApplyResources(Me.UserDatenToolStripMenuItem, "UserDatenToolStripMenuItem")
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.toolStripSeparator4, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator3})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        resources.ApplyResources(Me.EditToolStripMenuItem, "EditToolStripMenuItem")
        '
        'CopyToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        '
        'PasteToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        resources.ApplyResources(Me.toolStripSeparator4, "toolStripSeparator4")
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        resources.ApplyResources(Me.SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'TextToolStripMenuItem
        '
        Me.TextToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IntroductionToolStripMenuItem, Me.QuellennachweisToolStripMenuItem, Me.ImpressumToolStripMenuItem, Me.AbkürzungenToolStripMenuItem, Me.RegionenImGebietDerFloraToolStripMenuItem, Me.KarteZumGebietDerFloraToolStripMenuItem, Me.GlossaryToolStripMenuItem})
        Me.TextToolStripMenuItem.Name = "TextToolStripMenuItem"
        resources.ApplyResources(Me.TextToolStripMenuItem, "TextToolStripMenuItem")
        '
        'IntroductionToolStripMenuItem
        '
        Me.IntroductionToolStripMenuItem.Name = "IntroductionToolStripMenuItem"
        resources.ApplyResources(Me.IntroductionToolStripMenuItem, "IntroductionToolStripMenuItem")
        '
        'QuellennachweisToolStripMenuItem
        '
        Me.QuellennachweisToolStripMenuItem.Name = "QuellennachweisToolStripMenuItem"
        resources.ApplyResources(Me.QuellennachweisToolStripMenuItem, "QuellennachweisToolStripMenuItem")
        '
        'ImpressumToolStripMenuItem
        '
        Me.ImpressumToolStripMenuItem.Name = "ImpressumToolStripMenuItem"
        resources.ApplyResources(Me.ImpressumToolStripMenuItem, "ImpressumToolStripMenuItem")
        '
        'AbkürzungenToolStripMenuItem
        '
        Me.AbkürzungenToolStripMenuItem.Name = "AbkürzungenToolStripMenuItem"
        resources.ApplyResources(Me.AbkürzungenToolStripMenuItem, "AbkürzungenToolStripMenuItem")
        '
        'RegionenImGebietDerFloraToolStripMenuItem
        '
        Me.RegionenImGebietDerFloraToolStripMenuItem.Name = "RegionenImGebietDerFloraToolStripMenuItem"
        resources.ApplyResources(Me.RegionenImGebietDerFloraToolStripMenuItem, "RegionenImGebietDerFloraToolStripMenuItem")
        '
        'KarteZumGebietDerFloraToolStripMenuItem
        '
        Me.KarteZumGebietDerFloraToolStripMenuItem.Name = "KarteZumGebietDerFloraToolStripMenuItem"
        resources.ApplyResources(Me.KarteZumGebietDerFloraToolStripMenuItem, "KarteZumGebietDerFloraToolStripMenuItem")
        '
        'GlossaryToolStripMenuItem
        '
        Me.GlossaryToolStripMenuItem.Name = "GlossaryToolStripMenuItem"
        resources.ApplyResources(Me.GlossaryToolStripMenuItem, "GlossaryToolStripMenuItem")
        '
        'WindowToolStripMenuItem
        '
        Me.WindowToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MaximizeToolStripMenuItem, Me.MinimizeToolStripMenuItem, Me.SmallToolStripMenuItem})
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        resources.ApplyResources(Me.WindowToolStripMenuItem, "WindowToolStripMenuItem")
        '
        'MaximizeToolStripMenuItem
        '
        Me.MaximizeToolStripMenuItem.Name = "MaximizeToolStripMenuItem"
        resources.ApplyResources(Me.MaximizeToolStripMenuItem, "MaximizeToolStripMenuItem")
        '
        'MinimizeToolStripMenuItem
        '
        Me.MinimizeToolStripMenuItem.Name = "MinimizeToolStripMenuItem"
        resources.ApplyResources(Me.MinimizeToolStripMenuItem, "MinimizeToolStripMenuItem")
        '
        'SmallToolStripMenuItem
        '
        Me.SmallToolStripMenuItem.Name = "SmallToolStripMenuItem"
        resources.ApplyResources(Me.SmallToolStripMenuItem, "SmallToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.ToolStripSeparator2, Me.HomePageStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        resources.ApplyResources(Me.HelpToolStripMenuItem1, "HelpToolStripMenuItem1")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'HomePageStripMenuItem
        '
        Me.HomePageStripMenuItem.Name = "HomePageStripMenuItem"
        resources.ApplyResources(Me.HomePageStripMenuItem, "HomePageStripMenuItem")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'lbSpec
        '
        resources.ApplyResources(Me.lbSpec, "lbSpec")
        Me.HelpProvider1.SetHelpKeyword(Me.lbSpec, resources.GetString("lbSpec.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.lbSpec, CType(resources.GetObject("lbSpec.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.lbSpec.Name = "lbSpec"
        Me.HelpProvider1.SetShowHelp(Me.lbSpec, CType(resources.GetObject("lbSpec.ShowHelp"), Boolean))
        '
        'txtFilter
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtFilter, resources.GetString("txtFilter.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.txtFilter, CType(resources.GetObject("txtFilter.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.txtFilter, "txtFilter")
        Me.txtFilter.Name = "txtFilter"
        Me.HelpProvider1.SetShowHelp(Me.txtFilter, CType(resources.GetObject("txtFilter.ShowHelp"), Boolean))
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        resources.ApplyResources(Me.ToolStripStatusLabel2, "ToolStripStatusLabel2")
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintDocument1
        '
        '
        'PrintPreviewDialog1
        '
        resources.ApplyResources(Me.PrintPreviewDialog1, "PrintPreviewDialog1")
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'ckFilter
        '
        resources.ApplyResources(Me.ckFilter, "ckFilter")
        Me.HelpProvider1.SetHelpKeyword(Me.ckFilter, resources.GetString("ckFilter.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.ckFilter, CType(resources.GetObject("ckFilter.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.ckFilter.Name = "ckFilter"
        Me.HelpProvider1.SetShowHelp(Me.ckFilter, CType(resources.GetObject("ckFilter.ShowHelp"), Boolean))
        Me.ckFilter.UseVisualStyleBackColor = True
        '
        'lbFilter
        '
        resources.ApplyResources(Me.lbFilter, "lbFilter")
        Me.lbFilter.Name = "lbFilter"
        '
        'btSetFilter
        '
        Me.HelpProvider1.SetHelpKeyword(Me.btSetFilter, resources.GetString("btSetFilter.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.btSetFilter, CType(resources.GetObject("btSetFilter.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.btSetFilter, "btSetFilter")
        Me.btSetFilter.Name = "btSetFilter"
        Me.HelpProvider1.SetShowHelp(Me.btSetFilter, CType(resources.GetObject("btSetFilter.ShowHelp"), Boolean))
        Me.btSetFilter.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        resources.ApplyResources(Me.HelpProvider1, "HelpProvider1")
        '
        'RichTextBox1
        '
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.AutoWordSelection = True
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.RichTextBox1, resources.GetString("RichTextBox1.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.RichTextBox1, CType(resources.GetObject("RichTextBox1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.RichTextBox1, CType(resources.GetObject("RichTextBox1.ShowHelp"), Boolean))
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'FEForma1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.btSetFilter)
        Me.Controls.Add(Me.lbFilter)
        Me.Controls.Add(Me.ckFilter)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lbSpec)
        Me.Controls.Add(Me.lbIndex)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpButton = True
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FEForma1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btQuit As System.Windows.Forms.Button
    Friend WithEvents btSearch As System.Windows.Forms.Button
    Friend WithEvents cbSearchresult As System.Windows.Forms.ComboBox
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents lbIndex As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IntroductionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GlossaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbSpec As System.Windows.Forms.ListBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ckFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lbFilter As System.Windows.Forms.Label
    Friend WithEvents btSetFilter As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents HomePageStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btGlossary As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents AbkürzungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegionenImGebietDerFloraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KarteZumGebietDerFloraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuellennachweisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpressumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btGoogle As System.Windows.Forms.Button
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MinimizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProgrammVerzeichnisseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgrammDatenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserDatenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportBilddatenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCacheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartBratatorFitschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
