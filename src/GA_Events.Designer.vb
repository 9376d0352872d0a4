<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GA_Events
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GA_Events))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DPStart = New System.Windows.Forms.DateTimePicker()
        Me.TxtSubject = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DPEnd = New System.Windows.Forms.DateTimePicker()
        Me.CbAllDay = New System.Windows.Forms.CheckBox()
        Me.TxtWhere = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtDescription = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LbUser = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Objet : "
        '
        'DPStart
        '
        Me.DPStart.CustomFormat = "dd/MM/yy HH:mm"
        Me.DPStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DPStart.Location = New System.Drawing.Point(84, 91)
        Me.DPStart.Name = "DPStart"
        Me.DPStart.Size = New System.Drawing.Size(117, 20)
        Me.DPStart.TabIndex = 2
        '
        'TxtSubject
        '
        Me.TxtSubject.Location = New System.Drawing.Point(84, 6)
        Me.TxtSubject.Multiline = True
        Me.TxtSubject.Name = "TxtSubject"
        Me.TxtSubject.Size = New System.Drawing.Size(474, 79)
        Me.TxtSubject.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 98)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Début"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(207, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fin :"
        '
        'DPEnd
        '
        Me.DPEnd.CustomFormat = "dd/MM/yy HH:mm"
        Me.DPEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DPEnd.Location = New System.Drawing.Point(249, 91)
        Me.DPEnd.Name = "DPEnd"
        Me.DPEnd.Size = New System.Drawing.Size(117, 20)
        Me.DPEnd.TabIndex = 3
        '
        'CbAllDay
        '
        Me.CbAllDay.AutoSize = True
        Me.CbAllDay.Location = New System.Drawing.Point(373, 92)
        Me.CbAllDay.Name = "CbAllDay"
        Me.CbAllDay.Size = New System.Drawing.Size(103, 17)
        Me.CbAllDay.TabIndex = 4
        Me.CbAllDay.Text = "Toute la journée"
        Me.CbAllDay.UseVisualStyleBackColor = True
        '
        'TxtWhere
        '
        Me.TxtWhere.Location = New System.Drawing.Point(84, 117)
        Me.TxtWhere.Name = "TxtWhere"
        Me.TxtWhere.Size = New System.Drawing.Size(474, 20)
        Me.TxtWhere.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Lieu : "
        '
        'TxtDescription
        '
        Me.TxtDescription.Location = New System.Drawing.Point(84, 143)
        Me.TxtDescription.Multiline = True
        Me.TxtDescription.Name = "TxtDescription"
        Me.TxtDescription.Size = New System.Drawing.Size(474, 79)
        Me.TxtDescription.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Description :"
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Image = CType(resources.GetObject("BtnOk.Image"), System.Drawing.Image)
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(353, 449)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(133, 28)
        Me.BtnOk.TabIndex = 14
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
        Me.BtnCancel.Location = New System.Drawing.Point(492, 449)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(66, 28)
        Me.BtnCancel.TabIndex = 15
        Me.BtnCancel.Text = "Annuler"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 235)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(160, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Liste des utilisateurs concernés :"
        '
        'LbUser
        '
        Me.LbUser.FormattingEnabled = True
        Me.LbUser.Location = New System.Drawing.Point(84, 258)
        Me.LbUser.Name = "LbUser"
        Me.LbUser.Size = New System.Drawing.Size(474, 186)
        Me.LbUser.TabIndex = 7
        '
        'GA_Events
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 489)
        Me.Controls.Add(Me.LbUser)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.TxtDescription)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtWhere)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CbAllDay)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DPEnd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtSubject)
        Me.Controls.Add(Me.DPStart)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "GA_Events"
        Me.Text = "Créer un évènements sur Google Agenda"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents DPStart As DateTimePicker
    Friend WithEvents TxtSubject As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents DPEnd As DateTimePicker
    Friend WithEvents CbAllDay As CheckBox
    Friend WithEvents TxtWhere As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtDescription As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents LbUser As ListBox
End Class
