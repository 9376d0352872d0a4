<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestion_Stock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestion_Stock))
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.FAMILLE = New System.Windows.Forms.LinkLabel()
        Me.SOUS_FAMILLE = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ARTICLE = New System.Windows.Forms.LinkLabel()
        Me.COMMANDE = New System.Windows.Forms.LinkLabel()
        Me.JUSQUADATE = New System.Windows.Forms.LinkLabel()
        Me.TxtFamille = New System.Windows.Forms.TextBox()
        Me.TxtSousFamille = New System.Windows.Forms.TextBox()
        Me.TxtArticle = New System.Windows.Forms.TextBox()
        Me.TxtCommande = New System.Windows.Forms.TextBox()
        Me.Dtp = New System.Windows.Forms.DateTimePicker()
        Me.BtnClearFamille = New System.Windows.Forms.Button()
        Me.BtnClearSousFamille = New System.Windows.Forms.Button()
        Me.BtnClearArticle = New System.Windows.Forms.Button()
        Me.BtnClearCommande = New System.Windows.Forms.Button()
        Me.BtnClearFournisseur = New System.Windows.Forms.Button()
        Me.TxtFournisseur = New System.Windows.Forms.TextBox()
        Me.FOURNISSEUR = New System.Windows.Forms.LinkLabel()
        Me.BtnClearTypeArticle = New System.Windows.Forms.Button()
        Me.TxtTypeArticle = New System.Windows.Forms.TextBox()
        Me.TYPE_ARTICLE = New System.Windows.Forms.LinkLabel()
        Me.ChMvt = New System.Windows.Forms.CheckBox()
        Me.BtnClearLocalisation = New System.Windows.Forms.Button()
        Me.TxtLocalisation = New System.Windows.Forms.TextBox()
        Me.LOCALISATION = New System.Windows.Forms.LinkLabel()
        Me.ChCalcBesNet = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Image = CType(resources.GetObject("BtnOk.Image"), System.Drawing.Image)
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(375, 310)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(67, 28)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "Valider"
        Me.BtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.Location = New System.Drawing.Point(448, 310)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(66, 28)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Fermer"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'FAMILLE
        '
        Me.FAMILLE.AutoSize = True
        Me.FAMILLE.Location = New System.Drawing.Point(11, 62)
        Me.FAMILLE.Name = "FAMILLE"
        Me.FAMILLE.Size = New System.Drawing.Size(48, 13)
        Me.FAMILLE.TabIndex = 7
        Me.FAMILLE.TabStop = True
        Me.FAMILLE.Text = "Famille : "
        '
        'SOUS_FAMILLE
        '
        Me.SOUS_FAMILLE.AutoSize = True
        Me.SOUS_FAMILLE.Location = New System.Drawing.Point(11, 93)
        Me.SOUS_FAMILLE.Name = "SOUS_FAMILLE"
        Me.SOUS_FAMILLE.Size = New System.Drawing.Size(75, 13)
        Me.SOUS_FAMILLE.TabIndex = 8
        Me.SOUS_FAMILLE.TabStop = True
        Me.SOUS_FAMILLE.Text = "Sous Famille : "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(289, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Sélectionnez vos critères en cliquant sur les liens appropriés"
        '
        'ARTICLE
        '
        Me.ARTICLE.AutoSize = True
        Me.ARTICLE.Location = New System.Drawing.Point(11, 124)
        Me.ARTICLE.Name = "ARTICLE"
        Me.ARTICLE.Size = New System.Drawing.Size(45, 13)
        Me.ARTICLE.TabIndex = 10
        Me.ARTICLE.TabStop = True
        Me.ARTICLE.Text = "Article : "
        '
        'COMMANDE
        '
        Me.COMMANDE.AutoSize = True
        Me.COMMANDE.Location = New System.Drawing.Point(11, 155)
        Me.COMMANDE.Name = "COMMANDE"
        Me.COMMANDE.Size = New System.Drawing.Size(66, 13)
        Me.COMMANDE.TabIndex = 11
        Me.COMMANDE.TabStop = True
        Me.COMMANDE.Text = "Commande :"
        '
        'JUSQUADATE
        '
        Me.JUSQUADATE.AutoSize = True
        Me.JUSQUADATE.Location = New System.Drawing.Point(11, 262)
        Me.JUSQUADATE.Name = "JUSQUADATE"
        Me.JUSQUADATE.Size = New System.Drawing.Size(90, 13)
        Me.JUSQUADATE.TabIndex = 12
        Me.JUSQUADATE.TabStop = True
        Me.JUSQUADATE.Text = "Jusqu'à une Date"
        '
        'TxtFamille
        '
        Me.TxtFamille.Location = New System.Drawing.Point(121, 59)
        Me.TxtFamille.Name = "TxtFamille"
        Me.TxtFamille.ReadOnly = True
        Me.TxtFamille.Size = New System.Drawing.Size(377, 20)
        Me.TxtFamille.TabIndex = 13
        '
        'TxtSousFamille
        '
        Me.TxtSousFamille.Location = New System.Drawing.Point(121, 90)
        Me.TxtSousFamille.Name = "TxtSousFamille"
        Me.TxtSousFamille.ReadOnly = True
        Me.TxtSousFamille.Size = New System.Drawing.Size(377, 20)
        Me.TxtSousFamille.TabIndex = 14
        '
        'TxtArticle
        '
        Me.TxtArticle.Location = New System.Drawing.Point(121, 121)
        Me.TxtArticle.Name = "TxtArticle"
        Me.TxtArticle.ReadOnly = True
        Me.TxtArticle.Size = New System.Drawing.Size(377, 20)
        Me.TxtArticle.TabIndex = 15
        '
        'TxtCommande
        '
        Me.TxtCommande.Location = New System.Drawing.Point(121, 152)
        Me.TxtCommande.Name = "TxtCommande"
        Me.TxtCommande.ReadOnly = True
        Me.TxtCommande.Size = New System.Drawing.Size(377, 20)
        Me.TxtCommande.TabIndex = 16
        '
        'Dtp
        '
        Me.Dtp.Location = New System.Drawing.Point(121, 256)
        Me.Dtp.Name = "Dtp"
        Me.Dtp.Size = New System.Drawing.Size(200, 20)
        Me.Dtp.TabIndex = 18
        Me.Dtp.Value = New Date(2100, 12, 31, 0, 0, 0, 0)
        '
        'BtnClearFamille
        '
        Me.BtnClearFamille.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearFamille.FlatAppearance.BorderSize = 0
        Me.BtnClearFamille.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearFamille.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearFamille.Image = CType(resources.GetObject("BtnClearFamille.Image"), System.Drawing.Image)
        Me.BtnClearFamille.Location = New System.Drawing.Point(504, 64)
        Me.BtnClearFamille.Name = "BtnClearFamille"
        Me.BtnClearFamille.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearFamille.TabIndex = 20
        Me.BtnClearFamille.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearFamille.UseVisualStyleBackColor = False
        '
        'BtnClearSousFamille
        '
        Me.BtnClearSousFamille.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearSousFamille.FlatAppearance.BorderSize = 0
        Me.BtnClearSousFamille.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearSousFamille.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearSousFamille.Image = CType(resources.GetObject("BtnClearSousFamille.Image"), System.Drawing.Image)
        Me.BtnClearSousFamille.Location = New System.Drawing.Point(504, 95)
        Me.BtnClearSousFamille.Name = "BtnClearSousFamille"
        Me.BtnClearSousFamille.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearSousFamille.TabIndex = 21
        Me.BtnClearSousFamille.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearSousFamille.UseVisualStyleBackColor = False
        '
        'BtnClearArticle
        '
        Me.BtnClearArticle.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearArticle.FlatAppearance.BorderSize = 0
        Me.BtnClearArticle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearArticle.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearArticle.Image = CType(resources.GetObject("BtnClearArticle.Image"), System.Drawing.Image)
        Me.BtnClearArticle.Location = New System.Drawing.Point(504, 124)
        Me.BtnClearArticle.Name = "BtnClearArticle"
        Me.BtnClearArticle.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearArticle.TabIndex = 22
        Me.BtnClearArticle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearArticle.UseVisualStyleBackColor = False
        '
        'BtnClearCommande
        '
        Me.BtnClearCommande.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearCommande.FlatAppearance.BorderSize = 0
        Me.BtnClearCommande.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearCommande.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearCommande.Image = CType(resources.GetObject("BtnClearCommande.Image"), System.Drawing.Image)
        Me.BtnClearCommande.Location = New System.Drawing.Point(504, 157)
        Me.BtnClearCommande.Name = "BtnClearCommande"
        Me.BtnClearCommande.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearCommande.TabIndex = 23
        Me.BtnClearCommande.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearCommande.UseVisualStyleBackColor = False
        '
        'BtnClearFournisseur
        '
        Me.BtnClearFournisseur.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearFournisseur.FlatAppearance.BorderSize = 0
        Me.BtnClearFournisseur.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearFournisseur.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearFournisseur.Image = CType(resources.GetObject("BtnClearFournisseur.Image"), System.Drawing.Image)
        Me.BtnClearFournisseur.Location = New System.Drawing.Point(504, 188)
        Me.BtnClearFournisseur.Name = "BtnClearFournisseur"
        Me.BtnClearFournisseur.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearFournisseur.TabIndex = 26
        Me.BtnClearFournisseur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearFournisseur.UseVisualStyleBackColor = False
        '
        'TxtFournisseur
        '
        Me.TxtFournisseur.Location = New System.Drawing.Point(121, 183)
        Me.TxtFournisseur.Name = "TxtFournisseur"
        Me.TxtFournisseur.ReadOnly = True
        Me.TxtFournisseur.Size = New System.Drawing.Size(377, 20)
        Me.TxtFournisseur.TabIndex = 25
        '
        'FOURNISSEUR
        '
        Me.FOURNISSEUR.AutoSize = True
        Me.FOURNISSEUR.Location = New System.Drawing.Point(11, 186)
        Me.FOURNISSEUR.Name = "FOURNISSEUR"
        Me.FOURNISSEUR.Size = New System.Drawing.Size(67, 13)
        Me.FOURNISSEUR.TabIndex = 24
        Me.FOURNISSEUR.TabStop = True
        Me.FOURNISSEUR.Text = "Fournisseur :"
        '
        'BtnClearTypeArticle
        '
        Me.BtnClearTypeArticle.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearTypeArticle.FlatAppearance.BorderSize = 0
        Me.BtnClearTypeArticle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearTypeArticle.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearTypeArticle.Image = CType(resources.GetObject("BtnClearTypeArticle.Image"), System.Drawing.Image)
        Me.BtnClearTypeArticle.Location = New System.Drawing.Point(504, 30)
        Me.BtnClearTypeArticle.Name = "BtnClearTypeArticle"
        Me.BtnClearTypeArticle.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearTypeArticle.TabIndex = 29
        Me.BtnClearTypeArticle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearTypeArticle.UseVisualStyleBackColor = False
        '
        'TxtTypeArticle
        '
        Me.TxtTypeArticle.Location = New System.Drawing.Point(121, 25)
        Me.TxtTypeArticle.Name = "TxtTypeArticle"
        Me.TxtTypeArticle.ReadOnly = True
        Me.TxtTypeArticle.Size = New System.Drawing.Size(377, 20)
        Me.TxtTypeArticle.TabIndex = 28
        '
        'TYPE_ARTICLE
        '
        Me.TYPE_ARTICLE.AutoSize = True
        Me.TYPE_ARTICLE.Location = New System.Drawing.Point(11, 28)
        Me.TYPE_ARTICLE.Name = "TYPE_ARTICLE"
        Me.TYPE_ARTICLE.Size = New System.Drawing.Size(80, 13)
        Me.TYPE_ARTICLE.TabIndex = 27
        Me.TYPE_ARTICLE.TabStop = True
        Me.TYPE_ARTICLE.Text = "Type d'Article : "
        '
        'ChMvt
        '
        Me.ChMvt.AutoSize = True
        Me.ChMvt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChMvt.Location = New System.Drawing.Point(10, 292)
        Me.ChMvt.Name = "ChMvt"
        Me.ChMvt.Size = New System.Drawing.Size(223, 17)
        Me.ChMvt.TabIndex = 30
        Me.ChMvt.Text = "Voir uniquement les articles mouvementés"
        Me.ChMvt.UseVisualStyleBackColor = True
        '
        'BtnClearLocalisation
        '
        Me.BtnClearLocalisation.BackColor = System.Drawing.Color.Transparent
        Me.BtnClearLocalisation.FlatAppearance.BorderSize = 0
        Me.BtnClearLocalisation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearLocalisation.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClearLocalisation.Image = CType(resources.GetObject("BtnClearLocalisation.Image"), System.Drawing.Image)
        Me.BtnClearLocalisation.Location = New System.Drawing.Point(504, 224)
        Me.BtnClearLocalisation.Name = "BtnClearLocalisation"
        Me.BtnClearLocalisation.Size = New System.Drawing.Size(10, 11)
        Me.BtnClearLocalisation.TabIndex = 33
        Me.BtnClearLocalisation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClearLocalisation.UseVisualStyleBackColor = False
        '
        'TxtLocalisation
        '
        Me.TxtLocalisation.Location = New System.Drawing.Point(121, 219)
        Me.TxtLocalisation.Name = "TxtLocalisation"
        Me.TxtLocalisation.ReadOnly = True
        Me.TxtLocalisation.Size = New System.Drawing.Size(377, 20)
        Me.TxtLocalisation.TabIndex = 32
        '
        'LOCALISATION
        '
        Me.LOCALISATION.AutoSize = True
        Me.LOCALISATION.Location = New System.Drawing.Point(11, 222)
        Me.LOCALISATION.Name = "LOCALISATION"
        Me.LOCALISATION.Size = New System.Drawing.Size(69, 13)
        Me.LOCALISATION.TabIndex = 31
        Me.LOCALISATION.TabStop = True
        Me.LOCALISATION.Text = "Localisation :"
        '
        'ChCalcBesNet
        '
        Me.ChCalcBesNet.AutoSize = True
        Me.ChCalcBesNet.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChCalcBesNet.Location = New System.Drawing.Point(10, 315)
        Me.ChCalcBesNet.Name = "ChCalcBesNet"
        Me.ChCalcBesNet.Size = New System.Drawing.Size(132, 17)
        Me.ChCalcBesNet.TabIndex = 34
        Me.ChCalcBesNet.Text = "Calcul des besoins net"
        Me.ChCalcBesNet.UseVisualStyleBackColor = True
        '
        'Gestion_Stock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 350)
        Me.Controls.Add(Me.ChCalcBesNet)
        Me.Controls.Add(Me.BtnClearLocalisation)
        Me.Controls.Add(Me.TxtLocalisation)
        Me.Controls.Add(Me.LOCALISATION)
        Me.Controls.Add(Me.ChMvt)
        Me.Controls.Add(Me.BtnClearTypeArticle)
        Me.Controls.Add(Me.TxtTypeArticle)
        Me.Controls.Add(Me.TYPE_ARTICLE)
        Me.Controls.Add(Me.BtnClearFournisseur)
        Me.Controls.Add(Me.TxtFournisseur)
        Me.Controls.Add(Me.FOURNISSEUR)
        Me.Controls.Add(Me.BtnClearCommande)
        Me.Controls.Add(Me.BtnClearArticle)
        Me.Controls.Add(Me.BtnClearSousFamille)
        Me.Controls.Add(Me.BtnClearFamille)
        Me.Controls.Add(Me.Dtp)
        Me.Controls.Add(Me.TxtCommande)
        Me.Controls.Add(Me.TxtArticle)
        Me.Controls.Add(Me.TxtSousFamille)
        Me.Controls.Add(Me.TxtFamille)
        Me.Controls.Add(Me.JUSQUADATE)
        Me.Controls.Add(Me.COMMANDE)
        Me.Controls.Add(Me.ARTICLE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SOUS_FAMILLE)
        Me.Controls.Add(Me.FAMILLE)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Gestion_Stock"
        Me.Text = "Critères de Sélection des Stocks"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents FAMILLE As LinkLabel
    Friend WithEvents SOUS_FAMILLE As LinkLabel
    Friend WithEvents Label1 As Label
    Friend WithEvents ARTICLE As LinkLabel
    Friend WithEvents COMMANDE As LinkLabel
    Friend WithEvents JUSQUADATE As LinkLabel
    Friend WithEvents TxtFamille As TextBox
    Friend WithEvents TxtSousFamille As TextBox
    Friend WithEvents TxtArticle As TextBox
    Friend WithEvents TxtCommande As TextBox
    Friend WithEvents Dtp As DateTimePicker
    Friend WithEvents BtnClearFamille As Button
    Friend WithEvents BtnClearSousFamille As Button
    Friend WithEvents BtnClearArticle As Button
    Friend WithEvents BtnClearCommande As Button
    Friend WithEvents BtnClearFournisseur As Button
    Friend WithEvents TxtFournisseur As TextBox
    Friend WithEvents FOURNISSEUR As LinkLabel
    Friend WithEvents BtnClearTypeArticle As Button
    Friend WithEvents TxtTypeArticle As TextBox
    Friend WithEvents TYPE_ARTICLE As LinkLabel
    Friend WithEvents ChMvt As CheckBox
    Friend WithEvents BtnClearLocalisation As Button
    Friend WithEvents TxtLocalisation As TextBox
    Friend WithEvents LOCALISATION As LinkLabel
    Friend WithEvents ChCalcBesNet As CheckBox
End Class
