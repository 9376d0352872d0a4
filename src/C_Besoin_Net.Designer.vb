<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class C_Besoin_Net
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(C_Besoin_Net))
        Me.PBox = New System.Windows.Forms.PictureBox()
        Me.LblNiveau = New System.Windows.Forms.Label()
        Me.LblArticle = New System.Windows.Forms.Label()
        Me.LblDesignation = New System.Windows.Forms.Label()
        Me.LblQte = New System.Windows.Forms.Label()
        Me.LblDateBesoin = New System.Windows.Forms.Label()
        Me.Pb = New System.Windows.Forms.ProgressBar()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PBox
        '
        Me.PBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBox.Image = CType(resources.GetObject("PBox.Image"), System.Drawing.Image)
        Me.PBox.Location = New System.Drawing.Point(735, 48)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(80, 110)
        Me.PBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBox.TabIndex = 7
        Me.PBox.TabStop = False
        '
        'LblNiveau
        '
        Me.LblNiveau.AutoSize = True
        Me.LblNiveau.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNiveau.ForeColor = System.Drawing.Color.DarkGreen
        Me.LblNiveau.Location = New System.Drawing.Point(13, 7)
        Me.LblNiveau.Name = "LblNiveau"
        Me.LblNiveau.Size = New System.Drawing.Size(85, 25)
        Me.LblNiveau.TabIndex = 0
        Me.LblNiveau.Text = "Niveau"
        '
        'LblArticle
        '
        Me.LblArticle.AutoSize = True
        Me.LblArticle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblArticle.ForeColor = System.Drawing.Color.Black
        Me.LblArticle.Location = New System.Drawing.Point(46, 36)
        Me.LblArticle.Name = "LblArticle"
        Me.LblArticle.Size = New System.Drawing.Size(100, 25)
        Me.LblArticle.TabIndex = 8
        Me.LblArticle.Text = "Article : "
        '
        'LblDesignation
        '
        Me.LblDesignation.AutoSize = True
        Me.LblDesignation.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDesignation.ForeColor = System.Drawing.Color.Black
        Me.LblDesignation.Location = New System.Drawing.Point(46, 61)
        Me.LblDesignation.Name = "LblDesignation"
        Me.LblDesignation.Size = New System.Drawing.Size(158, 25)
        Me.LblDesignation.TabIndex = 9
        Me.LblDesignation.Text = "Désignation : "
        '
        'LblQte
        '
        Me.LblQte.AutoSize = True
        Me.LblQte.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblQte.ForeColor = System.Drawing.Color.Black
        Me.LblQte.Location = New System.Drawing.Point(46, 86)
        Me.LblQte.Name = "LblQte"
        Me.LblQte.Size = New System.Drawing.Size(70, 25)
        Me.LblQte.TabIndex = 10
        Me.LblQte.Text = "Qté : "
        '
        'LblDateBesoin
        '
        Me.LblDateBesoin.AutoSize = True
        Me.LblDateBesoin.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDateBesoin.ForeColor = System.Drawing.Color.Black
        Me.LblDateBesoin.Location = New System.Drawing.Point(46, 111)
        Me.LblDateBesoin.Name = "LblDateBesoin"
        Me.LblDateBesoin.Size = New System.Drawing.Size(159, 25)
        Me.LblDateBesoin.TabIndex = 11
        Me.LblDateBesoin.Text = "Date besoin : "
        '
        'Pb
        '
        Me.Pb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pb.Location = New System.Drawing.Point(51, 139)
        Me.Pb.Name = "Pb"
        Me.Pb.Size = New System.Drawing.Size(678, 23)
        Me.Pb.TabIndex = 12
        '
        'C_Besoin_Net
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(827, 170)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pb)
        Me.Controls.Add(Me.LblDateBesoin)
        Me.Controls.Add(Me.LblQte)
        Me.Controls.Add(Me.LblDesignation)
        Me.Controls.Add(Me.LblArticle)
        Me.Controls.Add(Me.PBox)
        Me.Controls.Add(Me.LblNiveau)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "C_Besoin_Net"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calcul des Besoins Net - Séquoia Polymorphic'Révolution"
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PBox As PictureBox
    Friend WithEvents LblNiveau As Label
    Friend WithEvents LblArticle As Label
    Friend WithEvents LblDesignation As Label
    Friend WithEvents LblQte As Label
    Friend WithEvents LblDateBesoin As Label
    Friend WithEvents Pb As ProgressBar
    Friend WithEvents Bg As System.ComponentModel.BackgroundWorker
End Class
