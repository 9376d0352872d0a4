Partial Class Gutemberg
    Inherits System.Windows.Forms.UserControl

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gutemberg))
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.TSPrint = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSPrintChoice = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSModifyView = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSModify = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Redir = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_UpdateField = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_OpenDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSTableList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSendByMail = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSAddSendMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSExportXLS = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSExportDOC = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSExportHTM = New System.Windows.Forms.ToolStripMenuItem()
        Me.FnPerso = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsCopy = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSCopyExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyWord = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyHTML = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSTree = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSRefresh = New System.Windows.Forms.ToolStripSplitButton()
        Me.ActualiserRechargerLaStructureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActualiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPrevious = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSFirstPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPageNumber1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNext = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSLastPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPageNumber2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSFind = New System.Windows.Forms.ToolStripButton()
        Me.TSZoom = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSZoomL = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSZoomH = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPDFA = New System.Windows.Forms.ToolStripButton()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMnu_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_Width = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_Height = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_Mail = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_AddMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.CMnu_Search = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_Refresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_PDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_Excel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_Word = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_HTML = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.Bg = New System.ComponentModel.BackgroundWorker()
        Me.CmnuTC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSClosedAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS.SuspendLayout()
        Me.Cmnu.SuspendLayout()
        Me.CmnuTC.SuspendLayout()
        Me.SuspendLayout()
        '
        'TS
        '
        Me.TS.AllowDrop = True
        Me.TS.BackColor = System.Drawing.Color.White
        Me.TS.Dock = System.Windows.Forms.DockStyle.None
        Me.TS.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TS.ImageScalingSize = New System.Drawing.Size(48, 48)
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSPrint, Me.ToolStripSeparator1, Me.TSSendByMail, Me.ToolStripButton5, Me.TSExport, Me.TsCopy, Me.ToolStripSeparator3, Me.TSTree, Me.ToolStripSeparator4, Me.TSRefresh, Me.TSPrevious, Me.TSNext, Me.ToolStripSeparator5, Me.TSFind, Me.TSZoom, Me.TSPDFA})
        Me.TS.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.TS.Location = New System.Drawing.Point(94, 121)
        Me.TS.Name = "TS"
        Me.TS.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TS.Size = New System.Drawing.Size(1159, 91)
        Me.TS.TabIndex = 5
        Me.TS.Tag = "Menu général d'impression"
        Me.TS.Visible = False
        '
        'TSPrint
        '
        Me.TSPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSPrintChoice, Me.ToolStripSeparator2, Me.TSModifyView, Me.TSModify, Me.ToolStripSeparator12, Me.TS_Redir, Me.Ts_UpdateField, Me.TS_OpenDir, Me.TSTableList, Me.ToolStripSeparator6})
        Me.TSPrint.Image = CType(resources.GetObject("TSPrint.Image"), System.Drawing.Image)
        Me.TSPrint.ImageTransparentColor = System.Drawing.Color.White
        Me.TSPrint.Name = "TSPrint"
        Me.TSPrint.Size = New System.Drawing.Size(149, 88)
        Me.TSPrint.Text = "Impression Directe"
        Me.TSPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSPrint.ToolTipText = resources.GetString("TSPrint.ToolTipText")
        '
        'TSPrintChoice
        '
        Me.TSPrintChoice.Image = CType(resources.GetObject("TSPrintChoice.Image"), System.Drawing.Image)
        Me.TSPrintChoice.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSPrintChoice.Name = "TSPrintChoice"
        Me.TSPrintChoice.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.TSPrintChoice.Size = New System.Drawing.Size(390, 24)
        Me.TSPrintChoice.Text = "Sélectionner une Imprimante"
        Me.TSPrintChoice.ToolTipText = "Affiche la boîte de dialogue d'impression."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(387, 6)
        '
        'TSModifyView
        '
        Me.TSModifyView.Name = "TSModifyView"
        Me.TSModifyView.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.TSModifyView.Size = New System.Drawing.Size(390, 24)
        Me.TSModifyView.Text = "Modifier la(les) Vue(s) de l'état"
        '
        'TSModify
        '
        Me.TSModify.Image = CType(resources.GetObject("TSModify.Image"), System.Drawing.Image)
        Me.TSModify.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSModify.Name = "TSModify"
        Me.TSModify.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.TSModify.Size = New System.Drawing.Size(390, 24)
        Me.TSModify.Text = "Modifier le document (Crystal Reports)"
        Me.TSModify.ToolTipText = resources.GetString("TSModify.ToolTipText")
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(387, 6)
        '
        'TS_Redir
        '
        Me.TS_Redir.Image = CType(resources.GetObject("TS_Redir.Image"), System.Drawing.Image)
        Me.TS_Redir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TS_Redir.Name = "TS_Redir"
        Me.TS_Redir.Size = New System.Drawing.Size(390, 24)
        Me.TS_Redir.Text = "Rediriger l'état"
        '
        'Ts_UpdateField
        '
        Me.Ts_UpdateField.Image = CType(resources.GetObject("Ts_UpdateField.Image"), System.Drawing.Image)
        Me.Ts_UpdateField.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Ts_UpdateField.Name = "Ts_UpdateField"
        Me.Ts_UpdateField.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.Ts_UpdateField.Size = New System.Drawing.Size(390, 24)
        Me.Ts_UpdateField.Text = "MAJ des Champs + Copie Fichier"
        '
        'TS_OpenDir
        '
        Me.TS_OpenDir.Image = CType(resources.GetObject("TS_OpenDir.Image"), System.Drawing.Image)
        Me.TS_OpenDir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TS_OpenDir.Name = "TS_OpenDir"
        Me.TS_OpenDir.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.TS_OpenDir.Size = New System.Drawing.Size(390, 24)
        Me.TS_OpenDir.Text = "Ouvrir le dossier dans l'explorateur"
        '
        'TSTableList
        '
        Me.TSTableList.Image = CType(resources.GetObject("TSTableList.Image"), System.Drawing.Image)
        Me.TSTableList.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSTableList.Name = "TSTableList"
        Me.TSTableList.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.TSTableList.Size = New System.Drawing.Size(390, 24)
        Me.TSTableList.Text = "Liste des Tables"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(387, 6)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 91)
        '
        'TSSendByMail
        '
        Me.TSSendByMail.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSAddSendMail})
        Me.TSSendByMail.Image = CType(resources.GetObject("TSSendByMail.Image"), System.Drawing.Image)
        Me.TSSendByMail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSSendByMail.Name = "TSSendByMail"
        Me.TSSendByMail.Size = New System.Drawing.Size(144, 88)
        Me.TSSendByMail.Text = "Envoyer par EMail"
        Me.TSSendByMail.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSSendByMail.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSSendByMail.ToolTipText = resources.GetString("TSSendByMail.ToolTipText")
        '
        'TSAddSendMail
        '
        Me.TSAddSendMail.Name = "TSAddSendMail"
        Me.TSAddSendMail.Size = New System.Drawing.Size(393, 24)
        Me.TSAddSendMail.Text = "Ajouter au Mail en Cours (Outlook Uniquement)"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(6, 91)
        '
        'TSExport
        '
        Me.TSExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSExportXLS, Me.TSExportDOC, Me.TSExportHTM, Me.FnPerso})
        Me.TSExport.Image = CType(resources.GetObject("TSExport.Image"), System.Drawing.Image)
        Me.TSExport.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSExport.Name = "TSExport"
        Me.TSExport.Size = New System.Drawing.Size(98, 88)
        Me.TSExport.Tag = "Fichiers PDF|*.PDF"
        Me.TSExport.Text = "Export PDF"
        Me.TSExport.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSExport.ToolTipText = resources.GetString("TSExport.ToolTipText")
        '
        'TSExportXLS
        '
        Me.TSExportXLS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TSExportXLS.Name = "TSExportXLS"
        Me.TSExportXLS.Size = New System.Drawing.Size(229, 24)
        Me.TSExportXLS.Tag = "Fichiers Excel|*.XLS"
        Me.TSExportXLS.Text = "Export Excel"
        Me.TSExportXLS.ToolTipText = "Exporte le document courant sous format Excel."
        '
        'TSExportDOC
        '
        Me.TSExportDOC.Name = "TSExportDOC"
        Me.TSExportDOC.Size = New System.Drawing.Size(229, 24)
        Me.TSExportDOC.Tag = "Fichiers Word|*.DOC"
        Me.TSExportDOC.Text = "Export Word"
        Me.TSExportDOC.ToolTipText = "Exporte le document courant sous format Word." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TSExportHTM
        '
        Me.TSExportHTM.Name = "TSExportHTM"
        Me.TSExportHTM.Size = New System.Drawing.Size(229, 24)
        Me.TSExportHTM.Tag = "Fichiers HTML|*.HTM"
        Me.TSExportHTM.Text = "Export HTML"
        Me.TSExportHTM.ToolTipText = "Exporte le document courant sous format HTML." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'FnPerso
        '
        Me.FnPerso.Name = "FnPerso"
        Me.FnPerso.Size = New System.Drawing.Size(229, 24)
        Me.FnPerso.Text = "Fonction Personnalisée"
        '
        'TsCopy
        '
        Me.TsCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSCopyExcel, Me.TSCopyWord, Me.TSCopyHTML})
        Me.TsCopy.Image = CType(resources.GetObject("TsCopy.Image"), System.Drawing.Image)
        Me.TsCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsCopy.Name = "TsCopy"
        Me.TsCopy.Size = New System.Drawing.Size(94, 88)
        Me.TsCopy.Tag = "Fichiers PDF|*.PDF"
        Me.TsCopy.Text = "Copie PDF"
        Me.TsCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TsCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TsCopy.ToolTipText = resources.GetString("TsCopy.ToolTipText")
        '
        'TSCopyExcel
        '
        Me.TSCopyExcel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TSCopyExcel.Name = "TSCopyExcel"
        Me.TSCopyExcel.Size = New System.Drawing.Size(160, 24)
        Me.TSCopyExcel.Tag = "Fichiers Excel|*.XLS"
        Me.TSCopyExcel.Text = "Copie Excel"
        Me.TSCopyExcel.ToolTipText = "Exporte et copie dans le presse-papier le document courant sous format Excel."
        '
        'TSCopyWord
        '
        Me.TSCopyWord.Name = "TSCopyWord"
        Me.TSCopyWord.Size = New System.Drawing.Size(160, 24)
        Me.TSCopyWord.Tag = "Fichiers Word|*.DOC"
        Me.TSCopyWord.Text = "Copie Word"
        Me.TSCopyWord.ToolTipText = "Exporte et copie dans le presse-papier le document courant sous format Word." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TSCopyHTML
        '
        Me.TSCopyHTML.Name = "TSCopyHTML"
        Me.TSCopyHTML.Size = New System.Drawing.Size(160, 24)
        Me.TSCopyHTML.Tag = "Fichiers HTML|*.HTM"
        Me.TSCopyHTML.Text = "Copie HTML"
        Me.TSCopyHTML.ToolTipText = "Exporte et copie dans le presse-papier le document courant sous format HTML." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 91)
        '
        'TSTree
        '
        Me.TSTree.Image = CType(resources.GetObject("TSTree.Image"), System.Drawing.Image)
        Me.TSTree.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSTree.Name = "TSTree"
        Me.TSTree.Size = New System.Drawing.Size(103, 88)
        Me.TSTree.Text = "Arborescence"
        Me.TSTree.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSTree.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 91)
        '
        'TSRefresh
        '
        Me.TSRefresh.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActualiserRechargerLaStructureToolStripMenuItem, Me.ActualiserToolStripMenuItem})
        Me.TSRefresh.Image = CType(resources.GetObject("TSRefresh.Image"), System.Drawing.Image)
        Me.TSRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSRefresh.Name = "TSRefresh"
        Me.TSRefresh.Size = New System.Drawing.Size(119, 88)
        Me.TSRefresh.Text = "Actualiser (F5)"
        Me.TSRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ActualiserRechargerLaStructureToolStripMenuItem
        '
        Me.ActualiserRechargerLaStructureToolStripMenuItem.Name = "ActualiserRechargerLaStructureToolStripMenuItem"
        Me.ActualiserRechargerLaStructureToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.ActualiserRechargerLaStructureToolStripMenuItem.Size = New System.Drawing.Size(327, 24)
        Me.ActualiserRechargerLaStructureToolStripMenuItem.Text = "Actualiser (Recharger la Structure)"
        '
        'ActualiserToolStripMenuItem
        '
        Me.ActualiserToolStripMenuItem.Name = "ActualiserToolStripMenuItem"
        Me.ActualiserToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.ActualiserToolStripMenuItem.Size = New System.Drawing.Size(327, 24)
        Me.ActualiserToolStripMenuItem.Text = "Actualiser"
        Me.ActualiserToolStripMenuItem.Visible = False
        '
        'TSPrevious
        '
        Me.TSPrevious.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSFirstPage, Me.TSPageNumber1})
        Me.TSPrevious.Enabled = False
        Me.TSPrevious.Image = CType(resources.GetObject("TSPrevious.Image"), System.Drawing.Image)
        Me.TSPrevious.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSPrevious.Name = "TSPrevious"
        Me.TSPrevious.Size = New System.Drawing.Size(93, 88)
        Me.TSPrevious.Text = "Page Préc."
        Me.TSPrevious.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSPrevious.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSFirstPage
        '
        Me.TSFirstPage.Name = "TSFirstPage"
        Me.TSFirstPage.Size = New System.Drawing.Size(184, 24)
        Me.TSFirstPage.Text = "Première page"
        '
        'TSPageNumber1
        '
        Me.TSPageNumber1.Name = "TSPageNumber1"
        Me.TSPageNumber1.Size = New System.Drawing.Size(184, 24)
        Me.TSPageNumber1.Text = "Aller à la page..."
        '
        'TSNext
        '
        Me.TSNext.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSLastPage, Me.TSPageNumber2})
        Me.TSNext.Enabled = False
        Me.TSNext.Image = CType(resources.GetObject("TSNext.Image"), System.Drawing.Image)
        Me.TSNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSNext.Name = "TSNext"
        Me.TSNext.Size = New System.Drawing.Size(92, 88)
        Me.TSNext.Text = "Page Suiv."
        Me.TSNext.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSNext.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSLastPage
        '
        Me.TSLastPage.Name = "TSLastPage"
        Me.TSLastPage.Size = New System.Drawing.Size(183, 24)
        Me.TSLastPage.Text = "Dernière page"
        '
        'TSPageNumber2
        '
        Me.TSPageNumber2.Name = "TSPageNumber2"
        Me.TSPageNumber2.Size = New System.Drawing.Size(183, 24)
        Me.TSPageNumber2.Text = "Aller à la Page..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 91)
        '
        'TSFind
        '
        Me.TSFind.Image = CType(resources.GetObject("TSFind.Image"), System.Drawing.Image)
        Me.TSFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSFind.Name = "TSFind"
        Me.TSFind.Size = New System.Drawing.Size(86, 88)
        Me.TSFind.Text = "Rechercher"
        Me.TSFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSFind.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSZoom
        '
        Me.TSZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSZoomL, Me.TSZoomH})
        Me.TSZoom.Image = CType(resources.GetObject("TSZoom.Image"), System.Drawing.Image)
        Me.TSZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSZoom.Name = "TSZoom"
        Me.TSZoom.Size = New System.Drawing.Size(65, 88)
        Me.TSZoom.Text = "Zoom"
        Me.TSZoom.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TSZoom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSZoom.ToolTipText = "Zoomer en Avant" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Control : Zoomer en Arr" &
    "ière" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TSZoomL
        '
        Me.TSZoomL.Name = "TSZoomL"
        Me.TSZoomL.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.TSZoomL.Size = New System.Drawing.Size(320, 24)
        Me.TSZoomL.Text = "Ajuster à la Largeur de Page"
        Me.TSZoomL.ToolTipText = "Ajuste le Zoom pour visualiser la largeur de la page en entier " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "à l'écran."
        '
        'TSZoomH
        '
        Me.TSZoomH.Name = "TSZoomH"
        Me.TSZoomH.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.TSZoomH.Size = New System.Drawing.Size(320, 24)
        Me.TSZoomH.Text = "Ajuster à la Page"
        Me.TSZoomH.ToolTipText = "Ajuste le Zoom pour visualiser la page en entier "
        '
        'TSPDFA
        '
        Me.TSPDFA.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSPDFA.CheckOnClick = True
        Me.TSPDFA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSPDFA.Image = CType(resources.GetObject("TSPDFA.Image"), System.Drawing.Image)
        Me.TSPDFA.ImageTransparentColor = System.Drawing.Color.Black
        Me.TSPDFA.Name = "TSPDFA"
        Me.TSPDFA.Size = New System.Drawing.Size(52, 88)
        Me.TSPDFA.Text = "PDF/A"
        Me.TSPDFA.ToolTipText = "Transforme tout PDF en PDF/A conforme à la norme ISO " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pour la dématérialis" &
    "ation des documents." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ne cliquez pas sur cette icône, si v" &
    "ous ne possédez pas le logiciel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de rendu PDF adéquat."
        '
        'Tp
        '
        Me.Tp.IsBalloon = True
        Me.Tp.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.Tp.ToolTipTitle = "Gutemberg, l'impression simplifiée"
        '
        'Cmnu
        '
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMnu_Print, Me.ToolStripSeparator7, Me.Cmnu_Width, Me.Cmnu_Height, Me.ToolStripSeparator8, Me.Cmnu_Mail, Me.Cmnu_AddMail, Me.ToolStripSeparator9, Me.CMnu_Search, Me.Cmnu_Refresh, Me.ToolStripSeparator10, Me.Cmnu_PDF, Me.Cmnu_Excel, Me.Cmnu_Word, Me.Cmnu_HTML, Me.ToolStripSeparator13})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New System.Drawing.Size(321, 298)
        '
        'CMnu_Print
        '
        Me.CMnu_Print.Image = CType(resources.GetObject("CMnu_Print.Image"), System.Drawing.Image)
        Me.CMnu_Print.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CMnu_Print.Name = "CMnu_Print"
        Me.CMnu_Print.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.CMnu_Print.Size = New System.Drawing.Size(320, 24)
        Me.CMnu_Print.Text = "Sélectionner une Imprimante"
        Me.CMnu_Print.ToolTipText = "Affiche la boîte de dialogue d'impression."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(317, 6)
        '
        'Cmnu_Width
        '
        Me.Cmnu_Width.Name = "Cmnu_Width"
        Me.Cmnu_Width.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.Cmnu_Width.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Width.Text = "Ajuster à la Largeur de Page"
        Me.Cmnu_Width.ToolTipText = "Ajuste le Zoom pour visualiser la largeur de la page en entier " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "à l'écran."
        '
        'Cmnu_Height
        '
        Me.Cmnu_Height.Name = "Cmnu_Height"
        Me.Cmnu_Height.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.Cmnu_Height.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Height.Text = "Ajuster à la Page"
        Me.Cmnu_Height.ToolTipText = "Ajuste le Zoom pour visualiser la page en entier "
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(317, 6)
        '
        'Cmnu_Mail
        '
        Me.Cmnu_Mail.Image = CType(resources.GetObject("Cmnu_Mail.Image"), System.Drawing.Image)
        Me.Cmnu_Mail.Name = "Cmnu_Mail"
        Me.Cmnu_Mail.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Mail.Text = "Envoyer par Mail"
        '
        'Cmnu_AddMail
        '
        Me.Cmnu_AddMail.Image = CType(resources.GetObject("Cmnu_AddMail.Image"), System.Drawing.Image)
        Me.Cmnu_AddMail.Name = "Cmnu_AddMail"
        Me.Cmnu_AddMail.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_AddMail.Text = "Ajouter au Mail en cours"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(317, 6)
        '
        'CMnu_Search
        '
        Me.CMnu_Search.Image = CType(resources.GetObject("CMnu_Search.Image"), System.Drawing.Image)
        Me.CMnu_Search.Name = "CMnu_Search"
        Me.CMnu_Search.Size = New System.Drawing.Size(320, 24)
        Me.CMnu_Search.Text = "Rechercher"
        '
        'Cmnu_Refresh
        '
        Me.Cmnu_Refresh.Image = CType(resources.GetObject("Cmnu_Refresh.Image"), System.Drawing.Image)
        Me.Cmnu_Refresh.Name = "Cmnu_Refresh"
        Me.Cmnu_Refresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.Cmnu_Refresh.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Refresh.Text = "Actualiser"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(317, 6)
        '
        'Cmnu_PDF
        '
        Me.Cmnu_PDF.Image = CType(resources.GetObject("Cmnu_PDF.Image"), System.Drawing.Image)
        Me.Cmnu_PDF.Name = "Cmnu_PDF"
        Me.Cmnu_PDF.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_PDF.Tag = "Fichiers PDF|*.PDF"
        Me.Cmnu_PDF.Text = "Export PDF"
        '
        'Cmnu_Excel
        '
        Me.Cmnu_Excel.Image = CType(resources.GetObject("Cmnu_Excel.Image"), System.Drawing.Image)
        Me.Cmnu_Excel.Name = "Cmnu_Excel"
        Me.Cmnu_Excel.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Excel.Tag = "Fichiers Excel|*.XLS"
        Me.Cmnu_Excel.Text = "Export Excel"
        '
        'Cmnu_Word
        '
        Me.Cmnu_Word.Image = CType(resources.GetObject("Cmnu_Word.Image"), System.Drawing.Image)
        Me.Cmnu_Word.Name = "Cmnu_Word"
        Me.Cmnu_Word.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_Word.Tag = "Fichiers Word|*.DOC"
        Me.Cmnu_Word.Text = "Export Word"
        '
        'Cmnu_HTML
        '
        Me.Cmnu_HTML.Image = CType(resources.GetObject("Cmnu_HTML.Image"), System.Drawing.Image)
        Me.Cmnu_HTML.Name = "Cmnu_HTML"
        Me.Cmnu_HTML.Size = New System.Drawing.Size(320, 24)
        Me.Cmnu_HTML.Tag = "Fichiers HTML|*.HTM"
        Me.Cmnu_HTML.Text = "Export HTML"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(317, 6)
        '
        'Bg
        '
        Me.Bg.WorkerReportsProgress = True
        Me.Bg.WorkerSupportsCancellation = True
        '
        'CmnuTC
        '
        Me.CmnuTC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSClose, Me.TSCloseAll, Me.ToolStripSeparator11, Me.TSClosedAll})
        Me.CmnuTC.Name = "Cmnu"
        Me.CmnuTC.Size = New System.Drawing.Size(269, 82)
        '
        'TSClose
        '
        Me.TSClose.Image = CType(resources.GetObject("TSClose.Image"), System.Drawing.Image)
        Me.TSClose.Name = "TSClose"
        Me.TSClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.TSClose.Size = New System.Drawing.Size(268, 24)
        Me.TSClose.Text = "Fermer"
        '
        'TSCloseAll
        '
        Me.TSCloseAll.Image = CType(resources.GetObject("TSCloseAll.Image"), System.Drawing.Image)
        Me.TSCloseAll.Name = "TSCloseAll"
        Me.TSCloseAll.Size = New System.Drawing.Size(268, 24)
        Me.TSCloseAll.Text = "Fermer tout sauf cet élément"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(265, 6)
        '
        'TSClosedAll
        '
        Me.TSClosedAll.Name = "TSClosedAll"
        Me.TSClosedAll.Size = New System.Drawing.Size(268, 24)
        Me.TSClosedAll.Text = "Tout fermer"
        '
        'Gutemberg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TS)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Gutemberg"
        Me.Size = New System.Drawing.Size(1472, 506)
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.Cmnu.ResumeLayout(False)
        Me.CmnuTC.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
