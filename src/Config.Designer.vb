<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Config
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Config))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtArticle = New System.Windows.Forms.TextBox()
        Me.TxtDescription = New System.Windows.Forms.TextBox()
        Me.ImgDg = New System.Windows.Forms.ImageList(Me.components)
        Me.Img = New System.Windows.Forms.ImageList(Me.components)
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.Dg = New System.Windows.Forms.DataGridView()
        Me.Valeur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Commentaire = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TxtHelp = New System.Windows.Forms.RichTextBox()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnRL = New System.Windows.Forms.Button()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 333)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Code/Désignation " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de l'article configuré : "
        '
        'TxtArticle
        '
        Me.TxtArticle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtArticle.Location = New System.Drawing.Point(125, 338)
        Me.TxtArticle.Name = "TxtArticle"
        Me.TxtArticle.Size = New System.Drawing.Size(100, 20)
        Me.TxtArticle.TabIndex = 10
        '
        'TxtDescription
        '
        Me.TxtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDescription.Location = New System.Drawing.Point(231, 338)
        Me.TxtDescription.Name = "TxtDescription"
        Me.TxtDescription.Size = New System.Drawing.Size(389, 20)
        Me.TxtDescription.TabIndex = 11
        '
        'ImgDg
        '
        Me.ImgDg.ImageStream = CType(resources.GetObject("ImgDg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgDg.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgDg.Images.SetKeyName(0, "Zoom2.ico")
        Me.ImgDg.Images.SetKeyName(1, "Zoom1.ico")
        Me.ImgDg.Images.SetKeyName(2, "LDeroulante.ico")
        Me.ImgDg.Images.SetKeyName(3, "Cadenas.ico")
        Me.ImgDg.Images.SetKeyName(4, "Lien Hypertexte.ico")
        '
        'Img
        '
        Me.Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Img.TransparentColor = System.Drawing.Color.Transparent
        Me.Img.Images.SetKeyName(0, "Case à Cocher Vide.bmp")
        Me.Img.Images.SetKeyName(1, "Case à Cocher Pleine.bmp")
        Me.Img.Images.SetKeyName(2, "Warning.gif")
        '
        'Sp
        '
        Me.Sp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Sp.Location = New System.Drawing.Point(12, 12)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.Controls.Add(Me.Dg)
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.TxtHelp)
        Me.Sp.Size = New System.Drawing.Size(841, 312)
        Me.Sp.SplitterDistance = 634
        Me.Sp.TabIndex = 8
        Me.Sp.TabStop = False
        '
        'Dg
        '
        Me.Dg.AllowUserToAddRows = False
        Me.Dg.AllowUserToDeleteRows = False
        Me.Dg.AllowUserToResizeRows = False
        Me.Dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Valeur, Me.Description, Me.Commentaire})
        Me.Dg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dg.Location = New System.Drawing.Point(0, 0)
        Me.Dg.Name = "Dg"
        Me.Dg.RowHeadersWidth = 150
        Me.Dg.Size = New System.Drawing.Size(634, 312)
        Me.Dg.TabIndex = 1
        '
        'Valeur
        '
        Me.Valeur.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Valeur.HeaderText = "Value"
        Me.Valeur.Name = "Valeur"
        Me.Valeur.Width = 187
        '
        'Description
        '
        Me.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Description.FillWeight = 40.0!
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Width = 188
        '
        'Commentaire
        '
        Me.Commentaire.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Commentaire.FillWeight = 20.0!
        Me.Commentaire.HeaderText = "Commentaire"
        Me.Commentaire.Name = "Commentaire"
        '
        'TxtHelp
        '
        Me.TxtHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtHelp.Location = New System.Drawing.Point(0, 0)
        Me.TxtHelp.Name = "TxtHelp"
        Me.TxtHelp.Size = New System.Drawing.Size(203, 312)
        Me.TxtHelp.TabIndex = 0
        Me.TxtHelp.TabStop = False
        Me.TxtHelp.Text = ""
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Image = CType(resources.GetObject("BtnOk.Image"), System.Drawing.Image)
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(626, 333)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(133, 28)
        Me.BtnOk.TabIndex = 12
        Me.BtnOk.Text = "Valider (Ctrl+Entrée)"
        Me.BtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.Location = New System.Drawing.Point(765, 333)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(66, 28)
        Me.BtnCancel.TabIndex = 13
        Me.BtnCancel.Text = "Fermer"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnRL
        '
        Me.BtnRL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRL.Image = CType(resources.GetObject("BtnRL.Image"), System.Drawing.Image)
        Me.BtnRL.Location = New System.Drawing.Point(833, 334)
        Me.BtnRL.Name = "BtnRL"
        Me.BtnRL.Size = New System.Drawing.Size(20, 26)
        Me.BtnRL.TabIndex = 47
        Me.Tp.SetToolTip(Me.BtnRL, "Affiche/Masque la fenêtre d'aide")
        Me.BtnRL.UseVisualStyleBackColor = True
        '
        'Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(865, 366)
        Me.Controls.Add(Me.BtnRL)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.TxtDescription)
        Me.Controls.Add(Me.TxtArticle)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 400)
        Me.Name = "Config"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Veuillez répondre aux questions suivantes : "
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents TxtDescription As TextBox
    Friend WithEvents ImgDg As ImageList
    Friend WithEvents Img As ImageList
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents TxtHelp As RichTextBox
    Friend WithEvents BtnRL As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Valeur As DataGridViewTextBoxColumn
    Friend WithEvents Description As DataGridViewTextBoxColumn
    Friend WithEvents Commentaire As DataGridViewTextBoxColumn
    Public WithEvents TxtArticle As TextBox
    Public WithEvents Dg As DataGridView
End Class
