<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Etat
    Inherits PolymorpheRévolution.ParamAction

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Etat))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dg = New System.Windows.Forms.DataGridView()
        Me.PARAMETRE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VALEUR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dispatch = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Ch_QCrystal = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DUD = New System.Windows.Forms.DomainUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtTrace = New System.Windows.Forms.TextBox()
        Me.TxtImage = New System.Windows.Forms.TextBox()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnRefresh = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Chk_Assemblees = New System.Windows.Forms.CheckBox()
        Me.Img = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RBExportPDF = New System.Windows.Forms.RadioButton()
        Me.Pnl_Imp = New System.Windows.Forms.Panel()
        Me.RBExecution = New System.Windows.Forms.RadioButton()
        Me.RBImpression = New System.Windows.Forms.RadioButton()
        Me.RBMail = New System.Windows.Forms.RadioButton()
        Me.Txt_ExportPDFFile = New System.Windows.Forms.TextBox()
        Me.Pnl_Mail = New System.Windows.Forms.Panel()
        Me.Ch_VisuMail = New System.Windows.Forms.CheckBox()
        Me.TxtObjet = New System.Windows.Forms.TextBox()
        Me.TxtPJ = New System.Windows.Forms.TextBox()
        Me.TxtMessage = New System.Windows.Forms.TextBox()
        Me.PnlPrevisu = New System.Windows.Forms.Panel()
        Me.ChkBloquerImp = New System.Windows.Forms.CheckBox()
        Me.TxtDestinataire = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtPDFName = New System.Windows.Forms.TextBox()
        Me.TxtDocAssociés = New System.Windows.Forms.TextBox()
        Me.TxtSubjectMail = New System.Windows.Forms.TextBox()
        Me.TxtBodyMail = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtFileName = New System.Windows.Forms.LinkLabel()
        Me.Ch_NewTab = New System.Windows.Forms.CheckBox()
        Me.Txt_TitleTab = New System.Windows.Forms.TextBox()
        Me.Lbl_TitleTab = New System.Windows.Forms.Label()
        Me.Cb_PrintName = New System.Windows.Forms.ComboBox()
        Me.Cb_PaperSize = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TxtCc = New System.Windows.Forms.TextBox()
        Me.TxtCCi = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Pnl_Imp.SuspendLayout()
        Me.Pnl_Mail.SuspendLayout()
        Me.PnlPrevisu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Etat :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dg
        '
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PARAMETRE, Me.VALEUR, Me.Dispatch})
        Me.dg.Location = New System.Drawing.Point(8, 66)
        Me.dg.Margin = New System.Windows.Forms.Padding(4)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersWidth = 20
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dg.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dg.Size = New System.Drawing.Size(588, 106)
        Me.dg.TabIndex = 5
        '
        'PARAMETRE
        '
        Me.PARAMETRE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PARAMETRE.HeaderText = "Paramètre"
        Me.PARAMETRE.Name = "PARAMETRE"
        Me.PARAMETRE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'VALEUR
        '
        Me.VALEUR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.VALEUR.HeaderText = "Valeur"
        Me.VALEUR.Name = "VALEUR"
        Me.VALEUR.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.VALEUR.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Dispatch
        '
        Me.Dispatch.HeaderText = "Disp"
        Me.Dispatch.Name = "Dispatch"
        Me.Dispatch.Width = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 43)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Tag = ""
        Me.Label2.Text = "Paramètres de Liaison"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'Ch_QCrystal
        '
        Me.Ch_QCrystal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ch_QCrystal.AutoSize = True
        Me.Ch_QCrystal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ch_QCrystal.Location = New System.Drawing.Point(437, 42)
        Me.Ch_QCrystal.Margin = New System.Windows.Forms.Padding(4)
        Me.Ch_QCrystal.Name = "Ch_QCrystal"
        Me.Ch_QCrystal.Size = New System.Drawing.Size(159, 21)
        Me.Ch_QCrystal.TabIndex = 4
        Me.Ch_QCrystal.Text = "Question par Crystal"
        Me.Ch_QCrystal.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(524, 7)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 27)
        Me.Button1.TabIndex = 2
        Me.Tp.SetToolTip(Me.Button1, "Sélectionner un fichier")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DUD
        '
        Me.DUD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DUD.Items.Add("9")
        Me.DUD.Items.Add("8")
        Me.DUD.Items.Add("7")
        Me.DUD.Items.Add("6")
        Me.DUD.Items.Add("5")
        Me.DUD.Items.Add("4")
        Me.DUD.Items.Add("3")
        Me.DUD.Items.Add("2")
        Me.DUD.Items.Add("1")
        Me.DUD.Location = New System.Drawing.Point(154, 12)
        Me.DUD.Margin = New System.Windows.Forms.Padding(4)
        Me.DUD.Name = "DUD"
        Me.DUD.Size = New System.Drawing.Size(51, 22)
        Me.DUD.TabIndex = 7
        Me.DUD.Text = "1"
        Me.DUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 14)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 17)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Nombre de copies"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Paramètre"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.HeaderText = "Valeur"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(9, 379)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 22)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "SQL Trace Impression"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(9, 407)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(179, 22)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "SQL Image/CB 2D"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'TxtTrace
        '
        Me.TxtTrace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTrace.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TxtTrace.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.TxtTrace.Location = New System.Drawing.Point(191, 379)
        Me.TxtTrace.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtTrace.Name = "TxtTrace"
        Me.TxtTrace.Size = New System.Drawing.Size(385, 22)
        Me.TxtTrace.TabIndex = 7
        '
        'TxtImage
        '
        Me.TxtImage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtImage.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TxtImage.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.TxtImage.Location = New System.Drawing.Point(191, 407)
        Me.TxtImage.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtImage.Name = "TxtImage"
        Me.TxtImage.Size = New System.Drawing.Size(385, 22)
        Me.TxtImage.TabIndex = 8
        '
        'BtnRefresh
        '
        Me.BtnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRefresh.Image = CType(resources.GetObject("BtnRefresh.Image"), System.Drawing.Image)
        Me.BtnRefresh.Location = New System.Drawing.Point(561, 7)
        Me.BtnRefresh.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnRefresh.Name = "BtnRefresh"
        Me.BtnRefresh.Size = New System.Drawing.Size(35, 27)
        Me.BtnRefresh.TabIndex = 3
        Me.Tp.SetToolTip(Me.BtnRefresh, "Rafraichir les paramètres")
        Me.BtnRefresh.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label7.Location = New System.Drawing.Point(9, 435)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(179, 22)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Sql Doc Associés"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label7, "Ecrivez une requête avec une colonne qui contient le chemin " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "des différents documents que " &
        "vous souhaitez associer à votre mail.")
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.Image = CType(resources.GetObject("Label10.Image"), System.Drawing.Image)
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(9, 185)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(175, 26)
        Me.Label10.TabIndex = 54
        Me.Label10.Text = "Nom de l'imprimante"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label10, "Vous pouvez écrire une requête afin d'obtenir le nom de l'imprimante." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cette requête d" &
        "evra impérativement commencer par SELECT ...")
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label15.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label15.Location = New System.Drawing.Point(6, 214)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(148, 26)
        Me.Label15.TabIndex = 56
        Me.Label15.Text = "Taille du Papier"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.Label15, resources.GetString("Label15.ToolTip"))
        Me.Label15.Visible = False
        '
        'Chk_Assemblees
        '
        Me.Chk_Assemblees.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Chk_Assemblees.AutoSize = True
        Me.Chk_Assemblees.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Chk_Assemblees.Location = New System.Drawing.Point(16, 42)
        Me.Chk_Assemblees.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Assemblees.Name = "Chk_Assemblees"
        Me.Chk_Assemblees.Size = New System.Drawing.Size(153, 21)
        Me.Chk_Assemblees.TabIndex = 15
        Me.Chk_Assemblees.Text = "Copies Assemblées"
        Me.Chk_Assemblees.UseVisualStyleBackColor = True
        '
        'Img
        '
        Me.Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Img.TransparentColor = System.Drawing.Color.Transparent
        Me.Img.Images.SetKeyName(0, "Editer.ico")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Txt_ExportPDFFile)
        Me.GroupBox1.Controls.Add(Me.RBExportPDF)
        Me.GroupBox1.Controls.Add(Me.RBExecution)
        Me.GroupBox1.Controls.Add(Me.RBImpression)
        Me.GroupBox1.Controls.Add(Me.RBMail)
        Me.GroupBox1.Controls.Add(Me.Pnl_Mail)
        Me.GroupBox1.Controls.Add(Me.PnlPrevisu)
        Me.GroupBox1.Controls.Add(Me.Pnl_Imp)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 215)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(588, 156)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options d'éxécution"
        '
        'RBExportPDF
        '
        Me.RBExportPDF.AutoSize = True
        Me.RBExportPDF.Location = New System.Drawing.Point(7, 116)
        Me.RBExportPDF.Margin = New System.Windows.Forms.Padding(4)
        Me.RBExportPDF.Name = "RBExportPDF"
        Me.RBExportPDF.Size = New System.Drawing.Size(143, 21)
        Me.RBExportPDF.TabIndex = 41
        Me.RBExportPDF.Text = "Export PDF vers : "
        Me.RBExportPDF.UseVisualStyleBackColor = True
        '
        'Pnl_Imp
        '
        Me.Pnl_Imp.Controls.Add(Me.Label3)
        Me.Pnl_Imp.Controls.Add(Me.DUD)
        Me.Pnl_Imp.Controls.Add(Me.Chk_Assemblees)
        Me.Pnl_Imp.Location = New System.Drawing.Point(158, 21)
        Me.Pnl_Imp.Margin = New System.Windows.Forms.Padding(4)
        Me.Pnl_Imp.Name = "Pnl_Imp"
        Me.Pnl_Imp.Size = New System.Drawing.Size(213, 100)
        Me.Pnl_Imp.TabIndex = 39
        '
        'RBExecution
        '
        Me.RBExecution.AutoSize = True
        Me.RBExecution.Checked = True
        Me.RBExecution.Location = New System.Drawing.Point(8, 31)
        Me.RBExecution.Margin = New System.Windows.Forms.Padding(4)
        Me.RBExecution.Name = "RBExecution"
        Me.RBExecution.Size = New System.Drawing.Size(128, 21)
        Me.RBExecution.TabIndex = 16
        Me.RBExecution.TabStop = True
        Me.RBExecution.Text = "Prévisualisation"
        Me.RBExecution.UseVisualStyleBackColor = True
        '
        'RBImpression
        '
        Me.RBImpression.AutoSize = True
        Me.RBImpression.Location = New System.Drawing.Point(8, 59)
        Me.RBImpression.Margin = New System.Windows.Forms.Padding(4)
        Me.RBImpression.Name = "RBImpression"
        Me.RBImpression.Size = New System.Drawing.Size(97, 21)
        Me.RBImpression.TabIndex = 3
        Me.RBImpression.Text = "Impression"
        Me.RBImpression.UseVisualStyleBackColor = True
        '
        'RBMail
        '
        Me.RBMail.AutoSize = True
        Me.RBMail.Location = New System.Drawing.Point(8, 87)
        Me.RBMail.Margin = New System.Windows.Forms.Padding(4)
        Me.RBMail.Name = "RBMail"
        Me.RBMail.Size = New System.Drawing.Size(118, 21)
        Me.RBMail.TabIndex = 4
        Me.RBMail.Text = "Envoi par mail"
        Me.RBMail.UseVisualStyleBackColor = True
        '
        'Txt_ExportPDFFile
        '
        Me.Txt_ExportPDFFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_ExportPDFFile.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Txt_ExportPDFFile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.Txt_ExportPDFFile.Location = New System.Drawing.Point(154, 116)
        Me.Txt_ExportPDFFile.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_ExportPDFFile.Name = "Txt_ExportPDFFile"
        Me.Txt_ExportPDFFile.Size = New System.Drawing.Size(418, 22)
        Me.Txt_ExportPDFFile.TabIndex = 24
        Me.Txt_ExportPDFFile.Visible = False
        '
        'Pnl_Mail
        '
        Me.Pnl_Mail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pnl_Mail.Controls.Add(Me.Ch_VisuMail)
        Me.Pnl_Mail.Controls.Add(Me.TxtObjet)
        Me.Pnl_Mail.Controls.Add(Me.TxtPJ)
        Me.Pnl_Mail.Controls.Add(Me.TxtMessage)
        Me.Pnl_Mail.Location = New System.Drawing.Point(154, 21)
        Me.Pnl_Mail.Margin = New System.Windows.Forms.Padding(4)
        Me.Pnl_Mail.Name = "Pnl_Mail"
        Me.Pnl_Mail.Size = New System.Drawing.Size(217, 100)
        Me.Pnl_Mail.TabIndex = 17
        '
        'Ch_VisuMail
        '
        Me.Ch_VisuMail.AutoSize = True
        Me.Ch_VisuMail.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ch_VisuMail.Location = New System.Drawing.Point(12, 66)
        Me.Ch_VisuMail.Name = "Ch_VisuMail"
        Me.Ch_VisuMail.Size = New System.Drawing.Size(168, 21)
        Me.Ch_VisuMail.TabIndex = 24
        Me.Ch_VisuMail.Text = "Visualiser avant envoi"
        Me.Ch_VisuMail.UseVisualStyleBackColor = True
        '
        'TxtObjet
        '
        Me.TxtObjet.Location = New System.Drawing.Point(12, 12)
        Me.TxtObjet.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtObjet.Name = "TxtObjet"
        Me.TxtObjet.Size = New System.Drawing.Size(23, 22)
        Me.TxtObjet.TabIndex = 21
        Me.TxtObjet.Visible = False
        '
        'TxtPJ
        '
        Me.TxtPJ.Location = New System.Drawing.Point(74, 12)
        Me.TxtPJ.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtPJ.Name = "TxtPJ"
        Me.TxtPJ.Size = New System.Drawing.Size(23, 22)
        Me.TxtPJ.TabIndex = 23
        Me.TxtPJ.Visible = False
        '
        'TxtMessage
        '
        Me.TxtMessage.Location = New System.Drawing.Point(43, 12)
        Me.TxtMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtMessage.Name = "TxtMessage"
        Me.TxtMessage.Size = New System.Drawing.Size(23, 22)
        Me.TxtMessage.TabIndex = 22
        Me.TxtMessage.Visible = False
        '
        'PnlPrevisu
        '
        Me.PnlPrevisu.Controls.Add(Me.ChkBloquerImp)
        Me.PnlPrevisu.Location = New System.Drawing.Point(154, 21)
        Me.PnlPrevisu.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlPrevisu.Name = "PnlPrevisu"
        Me.PnlPrevisu.Size = New System.Drawing.Size(213, 100)
        Me.PnlPrevisu.TabIndex = 40
        '
        'ChkBloquerImp
        '
        Me.ChkBloquerImp.AutoSize = True
        Me.ChkBloquerImp.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChkBloquerImp.Location = New System.Drawing.Point(4, 8)
        Me.ChkBloquerImp.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkBloquerImp.Name = "ChkBloquerImp"
        Me.ChkBloquerImp.Size = New System.Drawing.Size(168, 21)
        Me.ChkBloquerImp.TabIndex = 15
        Me.ChkBloquerImp.Text = "Impression impossible"
        Me.ChkBloquerImp.UseVisualStyleBackColor = True
        '
        'TxtDestinataire
        '
        Me.TxtDestinataire.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDestinataire.Location = New System.Drawing.Point(191, 463)
        Me.TxtDestinataire.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDestinataire.Name = "TxtDestinataire"
        Me.TxtDestinataire.Size = New System.Drawing.Size(385, 22)
        Me.TxtDestinataire.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.Image = CType(resources.GetObject("Label13.Image"), System.Drawing.Image)
        Me.Label13.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label13.Location = New System.Drawing.Point(9, 463)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(179, 22)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "Mail destinataire"
        '
        'TxtPDFName
        '
        Me.TxtPDFName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPDFName.Location = New System.Drawing.Point(192, 547)
        Me.TxtPDFName.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtPDFName.Name = "TxtPDFName"
        Me.TxtPDFName.Size = New System.Drawing.Size(385, 22)
        Me.TxtPDFName.TabIndex = 11
        '
        'TxtDocAssociés
        '
        Me.TxtDocAssociés.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDocAssociés.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TxtDocAssociés.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.TxtDocAssociés.Location = New System.Drawing.Point(191, 435)
        Me.TxtDocAssociés.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDocAssociés.Name = "TxtDocAssociés"
        Me.TxtDocAssociés.Size = New System.Drawing.Size(385, 22)
        Me.TxtDocAssociés.TabIndex = 9
        '
        'TxtSubjectMail
        '
        Me.TxtSubjectMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSubjectMail.Location = New System.Drawing.Point(192, 575)
        Me.TxtSubjectMail.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtSubjectMail.Name = "TxtSubjectMail"
        Me.TxtSubjectMail.Size = New System.Drawing.Size(385, 22)
        Me.TxtSubjectMail.TabIndex = 12
        '
        'TxtBodyMail
        '
        Me.TxtBodyMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBodyMail.Location = New System.Drawing.Point(192, 603)
        Me.TxtBodyMail.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtBodyMail.Name = "TxtBodyMail"
        Me.TxtBodyMail.Size = New System.Drawing.Size(385, 22)
        Me.TxtBodyMail.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(10, 547)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(179, 22)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "Nom du Doc PDF"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Location = New System.Drawing.Point(10, 575)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(179, 22)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Sujet du Mail"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.Image = CType(resources.GetObject("Label9.Image"), System.Drawing.Image)
        Me.Label9.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label9.Location = New System.Drawing.Point(10, 603)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(179, 22)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "Corps du Mail"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtFileName
        '
        Me.TxtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFileName.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TxtFileName.Location = New System.Drawing.Point(55, 9)
        Me.TxtFileName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtFileName.Name = "TxtFileName"
        Me.TxtFileName.Size = New System.Drawing.Size(461, 26)
        Me.TxtFileName.TabIndex = 50
        Me.TxtFileName.TabStop = True
        Me.TxtFileName.Text = "..."
        Me.TxtFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ch_NewTab
        '
        Me.Ch_NewTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Ch_NewTab.AutoSize = True
        Me.Ch_NewTab.Location = New System.Drawing.Point(191, 635)
        Me.Ch_NewTab.Margin = New System.Windows.Forms.Padding(4)
        Me.Ch_NewTab.Name = "Ch_NewTab"
        Me.Ch_NewTab.Size = New System.Drawing.Size(321, 21)
        Me.Ch_NewTab.TabIndex = 51
        Me.Ch_NewTab.Text = "Présenter le document dans un nouvel onglet."
        Me.Ch_NewTab.UseVisualStyleBackColor = True
        '
        'Txt_TitleTab
        '
        Me.Txt_TitleTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_TitleTab.Enabled = False
        Me.Txt_TitleTab.Location = New System.Drawing.Point(192, 664)
        Me.Txt_TitleTab.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_TitleTab.Name = "Txt_TitleTab"
        Me.Txt_TitleTab.Size = New System.Drawing.Size(385, 22)
        Me.Txt_TitleTab.TabIndex = 52
        '
        'Lbl_TitleTab
        '
        Me.Lbl_TitleTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_TitleTab.Enabled = False
        Me.Lbl_TitleTab.Image = CType(resources.GetObject("Lbl_TitleTab.Image"), System.Drawing.Image)
        Me.Lbl_TitleTab.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lbl_TitleTab.Location = New System.Drawing.Point(4, 661)
        Me.Lbl_TitleTab.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_TitleTab.Name = "Lbl_TitleTab"
        Me.Lbl_TitleTab.Size = New System.Drawing.Size(179, 25)
        Me.Lbl_TitleTab.TabIndex = 53
        Me.Lbl_TitleTab.Text = "Titre Onglet"
        Me.Lbl_TitleTab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cb_PrintName
        '
        Me.Cb_PrintName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cb_PrintName.FormattingEnabled = True
        Me.Cb_PrintName.Location = New System.Drawing.Point(192, 182)
        Me.Cb_PrintName.Margin = New System.Windows.Forms.Padding(4)
        Me.Cb_PrintName.Name = "Cb_PrintName"
        Me.Cb_PrintName.Size = New System.Drawing.Size(404, 24)
        Me.Cb_PrintName.TabIndex = 55
        '
        'Cb_PaperSize
        '
        Me.Cb_PaperSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cb_PaperSize.FormattingEnabled = True
        Me.Cb_PaperSize.Location = New System.Drawing.Point(192, 215)
        Me.Cb_PaperSize.Margin = New System.Windows.Forms.Padding(4)
        Me.Cb_PaperSize.Name = "Cb_PaperSize"
        Me.Cb_PaperSize.Size = New System.Drawing.Size(404, 24)
        Me.Cb_PaperSize.TabIndex = 57
        Me.Cb_PaperSize.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.Image = CType(resources.GetObject("Label11.Image"), System.Drawing.Image)
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label11.Location = New System.Drawing.Point(9, 491)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(179, 22)
        Me.Label11.TabIndex = 58
        Me.Label11.Text = "Cc"
        '
        'TxtCc
        '
        Me.TxtCc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtCc.Location = New System.Drawing.Point(191, 491)
        Me.TxtCc.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtCc.Name = "TxtCc"
        Me.TxtCc.Size = New System.Drawing.Size(385, 22)
        Me.TxtCc.TabIndex = 59
        '
        'TxtCCi
        '
        Me.TxtCCi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtCCi.Location = New System.Drawing.Point(191, 519)
        Me.TxtCCi.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtCCi.Name = "TxtCCi"
        Me.TxtCCi.Size = New System.Drawing.Size(385, 22)
        Me.TxtCCi.TabIndex = 60
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.Image = CType(resources.GetObject("Label12.Image"), System.Drawing.Image)
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Location = New System.Drawing.Point(9, 519)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(179, 22)
        Me.Label12.TabIndex = 61
        Me.Label12.Text = "Cci"
        '
        'Etat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TxtCCi)
        Me.Controls.Add(Me.TxtCc)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Cb_PaperSize)
        Me.Controls.Add(Me.TxtDestinataire)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Cb_PrintName)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Lbl_TitleTab)
        Me.Controls.Add(Me.Txt_TitleTab)
        Me.Controls.Add(Me.Ch_NewTab)
        Me.Controls.Add(Me.TxtFileName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TxtBodyMail)
        Me.Controls.Add(Me.TxtSubjectMail)
        Me.Controls.Add(Me.TxtDocAssociés)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TxtPDFName)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnRefresh)
        Me.Controls.Add(Me.TxtImage)
        Me.Controls.Add(Me.TxtTrace)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Ch_QCrystal)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Etat"
        Me.Size = New System.Drawing.Size(609, 690)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Pnl_Imp.ResumeLayout(False)
        Me.Pnl_Imp.PerformLayout()
        Me.Pnl_Mail.ResumeLayout(False)
        Me.Pnl_Mail.PerformLayout()
        Me.PnlPrevisu.ResumeLayout(False)
        Me.PnlPrevisu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dg As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Ch_QCrystal As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DUD As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtTrace As System.Windows.Forms.TextBox
    Friend WithEvents TxtImage As System.Windows.Forms.TextBox
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Friend WithEvents BtnRefresh As System.Windows.Forms.Button
    Friend WithEvents Chk_Assemblees As System.Windows.Forms.CheckBox
    Friend WithEvents Img As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RBExecution As System.Windows.Forms.RadioButton
    Friend WithEvents RBImpression As System.Windows.Forms.RadioButton
    Friend WithEvents RBMail As System.Windows.Forms.RadioButton
    Friend WithEvents TxtPJ As System.Windows.Forms.TextBox
    Friend WithEvents TxtDestinataire As System.Windows.Forms.TextBox
    Friend WithEvents TxtMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TxtObjet As System.Windows.Forms.TextBox
    Friend WithEvents Pnl_Mail As System.Windows.Forms.Panel
    Friend WithEvents Pnl_Imp As System.Windows.Forms.Panel
    Friend WithEvents TxtPDFName As System.Windows.Forms.TextBox
    Friend WithEvents PnlPrevisu As System.Windows.Forms.Panel
    Friend WithEvents ChkBloquerImp As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtDocAssociés As System.Windows.Forms.TextBox
    Friend WithEvents TxtSubjectMail As System.Windows.Forms.TextBox
    Friend WithEvents TxtBodyMail As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TxtFileName As System.Windows.Forms.LinkLabel
    Friend WithEvents Ch_NewTab As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_TitleTab As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_TitleTab As System.Windows.Forms.Label
    Friend WithEvents PARAMETRE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VALEUR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dispatch As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Cb_PrintName As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Cb_PaperSize As ComboBox
    Friend WithEvents RBExportPDF As RadioButton
    Friend WithEvents Txt_ExportPDFFile As TextBox
    Friend WithEvents Ch_VisuMail As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TxtCc As TextBox
    Friend WithEvents TxtCCi As TextBox
    Friend WithEvents Label12 As Label
End Class
