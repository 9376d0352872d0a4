<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Generateur_Saisie
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Generateur_Saisie))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HDed = New System.Windows.Forms.MaskedTextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk7 = New System.Windows.Forms.CheckBox()
        Me.Chk6 = New System.Windows.Forms.CheckBox()
        Me.Chk5 = New System.Windows.Forms.CheckBox()
        Me.Chk4 = New System.Windows.Forms.CheckBox()
        Me.Chk3 = New System.Windows.Forms.CheckBox()
        Me.Chk2 = New System.Windows.Forms.CheckBox()
        Me.Chk1 = New System.Windows.Forms.CheckBox()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.CComm = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.CDep = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HFin = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.HDeb = New System.Windows.Forms.MaskedTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DTFin = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DTDeb = New System.Windows.Forms.DateTimePicker()
        Me.ImgDg = New System.Windows.Forms.ImageList(Me.components)
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.HDed)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.LinkLabel2)
        Me.Panel1.Controls.Add(Me.CComm)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.BtnDelete)
        Me.Panel1.Controls.Add(Me.BtnAdd)
        Me.Panel1.Controls.Add(Me.LinkLabel1)
        Me.Panel1.Controls.Add(Me.CDep)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.HFin)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.HDeb)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.DTFin)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.DTDeb)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(623, 501)
        Me.Panel1.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 157)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(178, 17)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "Durée Déductible (HH:mm)"
        '
        'HDed
        '
        Me.HDed.Location = New System.Drawing.Point(186, 153)
        Me.HDed.Mask = "00:00"
        Me.HDed.Name = "HDed"
        Me.HDed.Size = New System.Drawing.Size(41, 22)
        Me.HDed.TabIndex = 5
        Me.HDed.ValidatingType = GetType(Date)
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Chk7)
        Me.GroupBox1.Controls.Add(Me.Chk6)
        Me.GroupBox1.Controls.Add(Me.Chk5)
        Me.GroupBox1.Controls.Add(Me.Chk4)
        Me.GroupBox1.Controls.Add(Me.Chk3)
        Me.GroupBox1.Controls.Add(Me.Chk2)
        Me.GroupBox1.Controls.Add(Me.Chk1)
        Me.GroupBox1.Location = New System.Drawing.Point(234, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(375, 272)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        '
        'Chk7
        '
        Me.Chk7.AutoSize = True
        Me.Chk7.Location = New System.Drawing.Point(108, 63)
        Me.Chk7.Name = "Chk7"
        Me.Chk7.Size = New System.Drawing.Size(93, 21)
        Me.Chk7.TabIndex = 12
        Me.Chk7.Tag = "7"
        Me.Chk7.Text = "Dimanche"
        Me.Chk7.UseVisualStyleBackColor = True
        '
        'Chk6
        '
        Me.Chk6.AutoSize = True
        Me.Chk6.Location = New System.Drawing.Point(108, 37)
        Me.Chk6.Name = "Chk6"
        Me.Chk6.Size = New System.Drawing.Size(77, 21)
        Me.Chk6.TabIndex = 11
        Me.Chk6.Tag = "6"
        Me.Chk6.Text = "Samedi"
        Me.Chk6.UseVisualStyleBackColor = True
        '
        'Chk5
        '
        Me.Chk5.AutoSize = True
        Me.Chk5.Checked = True
        Me.Chk5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk5.Location = New System.Drawing.Point(108, 10)
        Me.Chk5.Name = "Chk5"
        Me.Chk5.Size = New System.Drawing.Size(87, 21)
        Me.Chk5.TabIndex = 10
        Me.Chk5.Tag = "5"
        Me.Chk5.Text = "Vendredi"
        Me.Chk5.UseVisualStyleBackColor = True
        '
        'Chk4
        '
        Me.Chk4.AutoSize = True
        Me.Chk4.Checked = True
        Me.Chk4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk4.Location = New System.Drawing.Point(8, 90)
        Me.Chk4.Name = "Chk4"
        Me.Chk4.Size = New System.Drawing.Size(64, 21)
        Me.Chk4.TabIndex = 9
        Me.Chk4.Tag = "4"
        Me.Chk4.Text = "Jeudi"
        Me.Chk4.UseVisualStyleBackColor = True
        '
        'Chk3
        '
        Me.Chk3.AutoSize = True
        Me.Chk3.Checked = True
        Me.Chk3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk3.Location = New System.Drawing.Point(8, 63)
        Me.Chk3.Name = "Chk3"
        Me.Chk3.Size = New System.Drawing.Size(85, 21)
        Me.Chk3.TabIndex = 8
        Me.Chk3.Tag = "3"
        Me.Chk3.Text = "Mercredi"
        Me.Chk3.UseVisualStyleBackColor = True
        '
        'Chk2
        '
        Me.Chk2.AutoSize = True
        Me.Chk2.Checked = True
        Me.Chk2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk2.Location = New System.Drawing.Point(8, 37)
        Me.Chk2.Name = "Chk2"
        Me.Chk2.Size = New System.Drawing.Size(65, 21)
        Me.Chk2.TabIndex = 7
        Me.Chk2.Tag = "2"
        Me.Chk2.Text = "Mardi"
        Me.Chk2.UseVisualStyleBackColor = True
        '
        'Chk1
        '
        Me.Chk1.AutoSize = True
        Me.Chk1.Checked = True
        Me.Chk1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk1.Location = New System.Drawing.Point(8, 10)
        Me.Chk1.Name = "Chk1"
        Me.Chk1.Size = New System.Drawing.Size(65, 21)
        Me.Chk1.TabIndex = 6
        Me.Chk1.Tag = "1"
        Me.Chk1.Text = "Lundi"
        Me.Chk1.UseVisualStyleBackColor = True
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(16, 392)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(133, 17)
        Me.LinkLabel2.TabIndex = 14
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Commentaire (Paie)"
        '
        'CComm
        '
        Me.CComm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CComm.Location = New System.Drawing.Point(186, 389)
        Me.CComm.Name = "CComm"
        Me.CComm.Size = New System.Drawing.Size(423, 22)
        Me.CComm.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(16, 449)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(593, 41)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "L'affectation se fera pour l'ensemble des salariés ou des ateliers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "sélectionné sur le Polymorphe sous-jacent."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Image = CType(resources.GetObject("BtnDelete.Image"), System.Drawing.Image)
        Me.BtnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDelete.Location = New System.Drawing.Point(519, 419)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(90, 26)
        Me.BtnDelete.TabIndex = 17
        Me.BtnDelete.Text = "Supprimer"
        Me.BtnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAdd.Image = CType(resources.GetObject("BtnAdd.Image"), System.Drawing.Image)
        Me.BtnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAdd.Location = New System.Drawing.Point(429, 419)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(83, 26)
        Me.BtnAdd.TabIndex = 16
        Me.BtnAdd.Text = "Affecter"
        Me.BtnAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(14, 362)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(147, 17)
        Me.LinkLabel1.TabIndex = 13
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Code dépense affecté"
        '
        'CDep
        '
        Me.CDep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CDep.Location = New System.Drawing.Point(186, 359)
        Me.CDep.Name = "CDep"
        Me.CDep.ReadOnly = True
        Me.CDep.Size = New System.Drawing.Size(423, 22)
        Me.CDep.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 127)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 17)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "Fin Période (HH:mm)"
        '
        'HFin
        '
        Me.HFin.Location = New System.Drawing.Point(186, 123)
        Me.HFin.Mask = "00:00"
        Me.HFin.Name = "HFin"
        Me.HFin.Size = New System.Drawing.Size(41, 22)
        Me.HFin.TabIndex = 4
        Me.HFin.ValidatingType = GetType(Date)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(159, 17)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Début Période (HH:mm)"
        '
        'HDeb
        '
        Me.HDeb.Location = New System.Drawing.Point(186, 90)
        Me.HDeb.Mask = "00:00"
        Me.HDeb.Name = "HDeb"
        Me.HDeb.Size = New System.Drawing.Size(41, 22)
        Me.HDeb.TabIndex = 3
        Me.HDeb.ValidatingType = GetType(Date)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 17)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Jusqu'à Quelle Date : "
        '
        'DTFin
        '
        Me.DTFin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTFin.CustomFormat = "dddd dd MMMM yyyy"
        Me.DTFin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTFin.Location = New System.Drawing.Point(186, 50)
        Me.DTFin.Name = "DTFin"
        Me.DTFin.Size = New System.Drawing.Size(417, 22)
        Me.DTFin.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(166, 17)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "A Partir de Quelle Date : "
        '
        'DTDeb
        '
        Me.DTDeb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTDeb.CustomFormat = "dddd dd MMMM yyyy"
        Me.DTDeb.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTDeb.Location = New System.Drawing.Point(186, 20)
        Me.DTDeb.Name = "DTDeb"
        Me.DTDeb.Size = New System.Drawing.Size(417, 22)
        Me.DTDeb.TabIndex = 1
        '
        'ImgDg
        '
        Me.ImgDg.ImageStream = CType(resources.GetObject("ImgDg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgDg.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgDg.Images.SetKeyName(0, "")
        Me.ImgDg.Images.SetKeyName(1, "")
        '
        'Generateur_Saisie
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(623, 501)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Generateur_Saisie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Générateur de Saisie - Sequoia PR"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Friend WithEvents ImgDg As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DTDeb As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HFin As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HDeb As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DTFin As System.Windows.Forms.DateTimePicker
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents CDep As System.Windows.Forms.TextBox
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents CComm As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk7 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk6 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk5 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk4 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents HDed As System.Windows.Forms.MaskedTextBox
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
End Class
