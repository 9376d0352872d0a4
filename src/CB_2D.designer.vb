<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CB_2D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CB_2D))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_CB = New System.Windows.Forms.TextBox()
        Me.BtnAnnuler = New System.Windows.Forms.Button()
        Me.BtnValider = New System.Windows.Forms.Button()
        Me.Btn_Genere = New System.Windows.Forms.Button()
        Me.PBox = New System.Windows.Forms.PictureBox()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(470, 34)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tapez votre texte (Max 7089 caractères Numériques ou 4296 Alphanumériques)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
    "Seules les chiffres et lettres sont acceptés ainsi que le point et l'espace. Pa" & _
    "s de retour à la ligne" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Txt_CB
        '
        Me.Txt_CB.Location = New System.Drawing.Point(16, 50)
        Me.Txt_CB.Multiline = True
        Me.Txt_CB.Name = "Txt_CB"
        Me.Txt_CB.Size = New System.Drawing.Size(467, 166)
        Me.Txt_CB.TabIndex = 1
        '
        'BtnAnnuler
        '
        Me.BtnAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnuler.Image = CType(resources.GetObject("BtnAnnuler.Image"), System.Drawing.Image)
        Me.BtnAnnuler.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAnnuler.Location = New System.Drawing.Point(413, 429)
        Me.BtnAnnuler.Name = "BtnAnnuler"
        Me.BtnAnnuler.Size = New System.Drawing.Size(70, 33)
        Me.BtnAnnuler.TabIndex = 11
        Me.BtnAnnuler.Text = "Annuler"
        Me.BtnAnnuler.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnAnnuler.UseVisualStyleBackColor = True
        '
        'BtnValider
        '
        Me.BtnValider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnValider.Image = CType(resources.GetObject("BtnValider.Image"), System.Drawing.Image)
        Me.BtnValider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnValider.Location = New System.Drawing.Point(336, 429)
        Me.BtnValider.Name = "BtnValider"
        Me.BtnValider.Size = New System.Drawing.Size(71, 33)
        Me.BtnValider.TabIndex = 10
        Me.BtnValider.Text = "Copier"
        Me.BtnValider.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnValider.UseVisualStyleBackColor = True
        '
        'Btn_Genere
        '
        Me.Btn_Genere.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Genere.Image = CType(resources.GetObject("Btn_Genere.Image"), System.Drawing.Image)
        Me.Btn_Genere.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Genere.Location = New System.Drawing.Point(259, 222)
        Me.Btn_Genere.Name = "Btn_Genere"
        Me.Btn_Genere.Size = New System.Drawing.Size(221, 141)
        Me.Btn_Genere.TabIndex = 12
        Me.Btn_Genere.Text = "Générer"
        Me.Btn_Genere.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Genere.UseVisualStyleBackColor = True
        '
        'PBox
        '
        Me.PBox.Location = New System.Drawing.Point(16, 222)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(240, 240)
        Me.PBox.TabIndex = 13
        Me.PBox.TabStop = False
        '
        'CB_2D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 470)
        Me.Controls.Add(Me.PBox)
        Me.Controls.Add(Me.Btn_Genere)
        Me.Controls.Add(Me.BtnAnnuler)
        Me.Controls.Add(Me.BtnValider)
        Me.Controls.Add(Me.Txt_CB)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CB_2D"
        Me.Text = "Code Barre 2D"
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Txt_CB As System.Windows.Forms.TextBox
    Friend WithEvents BtnAnnuler As System.Windows.Forms.Button
    Friend WithEvents BtnValider As System.Windows.Forms.Button
    Friend WithEvents Btn_Genere As System.Windows.Forms.Button
    Friend WithEvents PBox As System.Windows.Forms.PictureBox
End Class
