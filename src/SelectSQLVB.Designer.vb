<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectSQLVB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectSQLVB))
        Me.Txt = New System.Windows.Forms.TextBox()
        Me.BtnSQL = New System.Windows.Forms.Button()
        Me.BtnVB = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Txt
        '
        Me.Txt.Location = New System.Drawing.Point(12, 12)
        Me.Txt.Multiline = True
        Me.Txt.Name = "Txt"
        Me.Txt.ReadOnly = True
        Me.Txt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt.Size = New System.Drawing.Size(520, 130)
        Me.Txt.TabIndex = 0
        Me.Txt.TabStop = False
        '
        'BtnSQL
        '
        Me.BtnSQL.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.BtnSQL.Image = CType(resources.GetObject("BtnSQL.Image"), System.Drawing.Image)
        Me.BtnSQL.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnSQL.Location = New System.Drawing.Point(427, 176)
        Me.BtnSQL.Name = "BtnSQL"
        Me.BtnSQL.Size = New System.Drawing.Size(105, 59)
        Me.BtnSQL.TabIndex = 1
        Me.BtnSQL.Text = "Générateur SQL"
        Me.BtnSQL.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnSQL.UseVisualStyleBackColor = True
        '
        'BtnVB
        '
        Me.BtnVB.DialogResult = System.Windows.Forms.DialogResult.No
        Me.BtnVB.Image = CType(resources.GetObject("BtnVB.Image"), System.Drawing.Image)
        Me.BtnVB.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnVB.Location = New System.Drawing.Point(427, 338)
        Me.BtnVB.Name = "BtnVB"
        Me.BtnVB.Size = New System.Drawing.Size(105, 59)
        Me.BtnVB.TabIndex = 2
        Me.BtnVB.Text = "Générateur VB.Net"
        Me.BtnVB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnVB.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 145)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(526, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Dans quel type d'éditeur souhaitez vous créer ou modifier votre code : "
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(393, 162)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "En utilisant le générateur SQL, vous aurez la possibilité de rechercher n'importe " &
    "quel information au travers de la base de données."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 338)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(393, 46)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "En utilisant le générateur Vb, vous augmenterez la rapidité de traitement de vos " &
    "calculs complexes."
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Green
        Me.Label4.Location = New System.Drawing.Point(28, 372)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(393, 88)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Ex : SELECT CASE {CF_Epaisseur} " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CASE > 1200 : " &
    "RETURN {CF_Epaisseur} * 2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CASE >500 : RETURN {CF_Epaisseur} * 1" &
    ".5" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CASE ELSE : RETURN {Cf_Epaisseur}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "END SELECT"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(28, 230)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(393, 88)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'SelectSQLVB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 476)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnVB)
        Me.Controls.Add(Me.BtnSQL)
        Me.Controls.Add(Me.Txt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SelectSQLVB"
        Me.Text = "Séquoia Polymorphic'Révolution"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Txt As TextBox
    Friend WithEvents BtnSQL As Button
    Friend WithEvents BtnVB As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
End Class
