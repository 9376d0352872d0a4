<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodeEditor
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Variables", 2, 2)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Variables de Ligne")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Connecteurs", 4, 4)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Fonctions Mathématique", 1, 1)
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Fonctions Texte", 3, 3)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Blocs de Code", 5, 5)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Formule")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CodeEditor))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TRV = New System.Windows.Forms.TreeView()
        Me.Img = New System.Windows.Forms.ImageList(Me.components)
        Me.TxtHelp = New System.Windows.Forms.TextBox()
        Me.RTB = New PolymorpheRévolution.CodeEditor()
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.TSNew = New System.Windows.Forms.ToolStripButton()
        Me.TSOpen = New System.Windows.Forms.ToolStripButton()
        Me.TSSave = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.TSUndo = New System.Windows.Forms.ToolStripButton()
        Me.TSRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCut = New System.Windows.Forms.ToolStripButton()
        Me.TSCopy = New System.Windows.Forms.ToolStripButton()
        Me.TSPaste = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsExecute = New System.Windows.Forms.ToolStripButton()
        Me.TSCancel = New System.Windows.Forms.ToolStripButton()
        Me.TS_Ok = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Cmnu.SuspendLayout()
        Me.TS.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RTB)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TS)
        Me.SplitContainer1.Size = New System.Drawing.Size(789, 450)
        Me.SplitContainer1.SplitterDistance = 195
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TRV)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TxtHelp)
        Me.SplitContainer2.Size = New System.Drawing.Size(195, 450)
        Me.SplitContainer2.SplitterDistance = 350
        Me.SplitContainer2.TabIndex = 0
        '
        'TRV
        '
        Me.TRV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TRV.ImageIndex = 0
        Me.TRV.ImageList = Me.Img
        Me.TRV.Indent = 13
        Me.TRV.Location = New System.Drawing.Point(0, 0)
        Me.TRV.Name = "TRV"
        TreeNode1.ImageIndex = 2
        TreeNode1.Name = "NVar"
        TreeNode1.SelectedImageIndex = 2
        TreeNode1.Text = "Variables"
        TreeNode2.Name = "NLg"
        TreeNode2.Text = "Variables de Ligne"
        TreeNode3.ImageIndex = 4
        TreeNode3.Name = "NConn"
        TreeNode3.SelectedImageIndex = 4
        TreeNode3.Text = "Connecteurs"
        TreeNode4.ImageIndex = 1
        TreeNode4.Name = "NMath"
        TreeNode4.SelectedImageIndex = 1
        TreeNode4.Text = "Fonctions Mathématique"
        TreeNode5.ImageIndex = 3
        TreeNode5.Name = "NText"
        TreeNode5.SelectedImageIndex = 3
        TreeNode5.Text = "Fonctions Texte"
        TreeNode6.ImageIndex = 5
        TreeNode6.Name = "NLang"
        TreeNode6.SelectedImageIndex = 5
        TreeNode6.Text = "Blocs de Code"
        TreeNode7.ForeColor = System.Drawing.Color.Red
        TreeNode7.Name = "Formule"
        TreeNode7.Text = "Formule"
        Me.TRV.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode7})
        Me.TRV.SelectedImageIndex = 0
        Me.TRV.Size = New System.Drawing.Size(195, 350)
        Me.TRV.TabIndex = 1
        '
        'Img
        '
        Me.Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Img.TransparentColor = System.Drawing.Color.Transparent
        Me.Img.Images.SetKeyName(0, "Enr_Courant.ico")
        Me.Img.Images.SetKeyName(1, "")
        Me.Img.Images.SetKeyName(2, "")
        Me.Img.Images.SetKeyName(3, "ab.ico")
        Me.Img.Images.SetKeyName(4, "Lien Suivant.ico")
        Me.Img.Images.SetKeyName(5, "Feuille Grris.ico")
        '
        'TxtHelp
        '
        Me.TxtHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtHelp.Location = New System.Drawing.Point(0, 0)
        Me.TxtHelp.Multiline = True
        Me.TxtHelp.Name = "TxtHelp"
        Me.TxtHelp.ReadOnly = True
        Me.TxtHelp.Size = New System.Drawing.Size(195, 96)
        Me.TxtHelp.TabIndex = 0
        '
        'RTB
        '
        Me.RTB.AcceptsTab = True
        Me.RTB.ContextMenuStrip = Me.Cmnu
        Me.RTB.DetectUrls = False
        Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB.HideSelection = False
        Me.RTB.Location = New System.Drawing.Point(0, 25)
        Me.RTB.Name = "RTB"
        Me.RTB.Size = New System.Drawing.Size(590, 425)
        Me.RTB.TabIndex = 0
        Me.RTB.TabSize = 3
        Me.RTB.Text = ""
        '
        'Cmnu
        '
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMCut, Me.TSMCopy, Me.TSMPaste, Me.ToolStripSeparator4, Me.TSMUndo, Me.TSMRedo, Me.ToolStripSeparator5})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New System.Drawing.Size(158, 126)
        '
        'TSMCut
        '
        Me.TSMCut.Image = CType(resources.GetObject("TSMCut.Image"), System.Drawing.Image)
        Me.TSMCut.Name = "TSMCut"
        Me.TSMCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.TSMCut.Size = New System.Drawing.Size(157, 22)
        Me.TSMCut.Text = "Couper"
        '
        'TSMCopy
        '
        Me.TSMCopy.Image = CType(resources.GetObject("TSMCopy.Image"), System.Drawing.Image)
        Me.TSMCopy.Name = "TSMCopy"
        Me.TSMCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TSMCopy.Size = New System.Drawing.Size(157, 22)
        Me.TSMCopy.Text = "Copier"
        '
        'TSMPaste
        '
        Me.TSMPaste.Image = CType(resources.GetObject("TSMPaste.Image"), System.Drawing.Image)
        Me.TSMPaste.Name = "TSMPaste"
        Me.TSMPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TSMPaste.Size = New System.Drawing.Size(157, 22)
        Me.TSMPaste.Text = "Coller"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(154, 6)
        '
        'TSMUndo
        '
        Me.TSMUndo.Image = CType(resources.GetObject("TSMUndo.Image"), System.Drawing.Image)
        Me.TSMUndo.Name = "TSMUndo"
        Me.TSMUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.TSMUndo.Size = New System.Drawing.Size(157, 22)
        Me.TSMUndo.Text = "Annuler"
        '
        'TSMRedo
        '
        Me.TSMRedo.Image = CType(resources.GetObject("TSMRedo.Image"), System.Drawing.Image)
        Me.TSMRedo.Name = "TSMRedo"
        Me.TSMRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.TSMRedo.Size = New System.Drawing.Size(157, 22)
        Me.TSMRedo.Text = "Refaire"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(154, 6)
        '
        'TS
        '
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSNew, Me.TSOpen, Me.TSSave, Me.toolStripSeparator, Me.TSUndo, Me.TSRedo, Me.ToolStripSeparator2, Me.TSCut, Me.TSCopy, Me.TSPaste, Me.toolStripSeparator1, Me.TsExecute, Me.TSCancel, Me.TS_Ok})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Size = New System.Drawing.Size(590, 25)
        Me.TS.TabIndex = 2
        Me.TS.Text = "ToolStrip1"
        '
        'TSNew
        '
        Me.TSNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSNew.Image = CType(resources.GetObject("TSNew.Image"), System.Drawing.Image)
        Me.TSNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSNew.Name = "TSNew"
        Me.TSNew.Size = New System.Drawing.Size(23, 22)
        Me.TSNew.Text = "&Nouveau"
        '
        'TSOpen
        '
        Me.TSOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSOpen.Image = CType(resources.GetObject("TSOpen.Image"), System.Drawing.Image)
        Me.TSOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSOpen.Name = "TSOpen"
        Me.TSOpen.Size = New System.Drawing.Size(23, 22)
        Me.TSOpen.Text = "&Ouvrir"
        '
        'TSSave
        '
        Me.TSSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSSave.Image = CType(resources.GetObject("TSSave.Image"), System.Drawing.Image)
        Me.TSSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSSave.Name = "TSSave"
        Me.TSSave.Size = New System.Drawing.Size(23, 22)
        Me.TSSave.Text = "&Enregistrer"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'TSUndo
        '
        Me.TSUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSUndo.Image = CType(resources.GetObject("TSUndo.Image"), System.Drawing.Image)
        Me.TSUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSUndo.Name = "TSUndo"
        Me.TSUndo.Size = New System.Drawing.Size(23, 22)
        Me.TSUndo.Text = "ToolStripButton2"
        '
        'TSRedo
        '
        Me.TSRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSRedo.Image = CType(resources.GetObject("TSRedo.Image"), System.Drawing.Image)
        Me.TSRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSRedo.Name = "TSRedo"
        Me.TSRedo.Size = New System.Drawing.Size(23, 22)
        Me.TSRedo.Text = "ToolStripButton3"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSCut
        '
        Me.TSCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCut.Image = CType(resources.GetObject("TSCut.Image"), System.Drawing.Image)
        Me.TSCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCut.Name = "TSCut"
        Me.TSCut.Size = New System.Drawing.Size(23, 22)
        Me.TSCut.Text = "C&ouper"
        '
        'TSCopy
        '
        Me.TSCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCopy.Image = CType(resources.GetObject("TSCopy.Image"), System.Drawing.Image)
        Me.TSCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCopy.Name = "TSCopy"
        Me.TSCopy.Size = New System.Drawing.Size(23, 22)
        Me.TSCopy.Text = "Co&pier"
        '
        'TSPaste
        '
        Me.TSPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSPaste.Image = CType(resources.GetObject("TSPaste.Image"), System.Drawing.Image)
        Me.TSPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSPaste.Name = "TSPaste"
        Me.TSPaste.Size = New System.Drawing.Size(23, 22)
        Me.TSPaste.Text = "Co&ller"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TsExecute
        '
        Me.TsExecute.Image = CType(resources.GetObject("TsExecute.Image"), System.Drawing.Image)
        Me.TsExecute.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsExecute.Name = "TsExecute"
        Me.TsExecute.Size = New System.Drawing.Size(94, 22)
        Me.TsExecute.Text = "Exécuter (F5)"
        Me.TsExecute.ToolTipText = "Tester la formule (F5)"
        '
        'TSCancel
        '
        Me.TSCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSCancel.Image = CType(resources.GetObject("TSCancel.Image"), System.Drawing.Image)
        Me.TSCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCancel.Name = "TSCancel"
        Me.TSCancel.Size = New System.Drawing.Size(69, 22)
        Me.TSCancel.Text = "Annuler"
        Me.TSCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TS_Ok
        '
        Me.TS_Ok.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Ok.Image = CType(resources.GetObject("TS_Ok.Image"), System.Drawing.Image)
        Me.TS_Ok.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Ok.Name = "TS_Ok"
        Me.TS_Ok.Size = New System.Drawing.Size(63, 22)
        Me.TS_Ok.Text = "Valider"
        Me.TS_Ok.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(789, 450)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "CodeEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CodeEditor"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Cmnu.ResumeLayout(False)
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TS As System.Windows.Forms.ToolStrip
    Friend WithEvents TSNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TRV As System.Windows.Forms.TreeView
    Friend WithEvents RTB As PolymorpheRévolution.CodeEditor
    Friend WithEvents TsExecute As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Ok As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Img As System.Windows.Forms.ImageList
    Friend WithEvents Cmnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSMCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TxtHelp As System.Windows.Forms.TextBox
End Class
