<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class C_Besoin_Graphique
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(C_Besoin_Graphique))
        Me.LblRef = New System.Windows.Forms.Label()
        Me.PbTotal = New System.Windows.Forms.ProgressBar()
        Me.PBLigne = New System.Windows.Forms.ProgressBar()
        Me.LblCommentaireLigne = New System.Windows.Forms.Label()
        Me.LblCommentaireComposant = New System.Windows.Forms.Label()
        Me.PbComposant = New System.Windows.Forms.ProgressBar()
        Me.PBox = New System.Windows.Forms.PictureBox()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblRef
        '
        Me.LblRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRef.ForeColor = System.Drawing.Color.DarkGreen
        Me.LblRef.Location = New System.Drawing.Point(13, 13)
        Me.LblRef.Name = "LblRef"
        Me.LblRef.Size = New System.Drawing.Size(802, 25)
        Me.LblRef.TabIndex = 0
        Me.LblRef.Text = "Référence"
        '
        'PbTotal
        '
        Me.PbTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PbTotal.Location = New System.Drawing.Point(18, 45)
        Me.PbTotal.Name = "PbTotal"
        Me.PbTotal.Size = New System.Drawing.Size(797, 23)
        Me.PbTotal.TabIndex = 2
        '
        'PBLigne
        '
        Me.PBLigne.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBLigne.Location = New System.Drawing.Point(18, 96)
        Me.PBLigne.Name = "PBLigne"
        Me.PBLigne.Size = New System.Drawing.Size(797, 23)
        Me.PBLigne.TabIndex = 3
        '
        'LblCommentaireLigne
        '
        Me.LblCommentaireLigne.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCommentaireLigne.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCommentaireLigne.Location = New System.Drawing.Point(18, 122)
        Me.LblCommentaireLigne.Name = "LblCommentaireLigne"
        Me.LblCommentaireLigne.Size = New System.Drawing.Size(797, 62)
        Me.LblCommentaireLigne.TabIndex = 4
        '
        'LblCommentaireComposant
        '
        Me.LblCommentaireComposant.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCommentaireComposant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCommentaireComposant.Location = New System.Drawing.Point(18, 213)
        Me.LblCommentaireComposant.Name = "LblCommentaireComposant"
        Me.LblCommentaireComposant.Size = New System.Drawing.Size(712, 113)
        Me.LblCommentaireComposant.TabIndex = 5
        '
        'PbComposant
        '
        Me.PbComposant.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PbComposant.Location = New System.Drawing.Point(18, 187)
        Me.PbComposant.Name = "PbComposant"
        Me.PbComposant.Size = New System.Drawing.Size(797, 23)
        Me.PbComposant.TabIndex = 6
        '
        'PBox
        '
        Me.PBox.Image = CType(resources.GetObject("PBox.Image"), System.Drawing.Image)
        Me.PBox.Location = New System.Drawing.Point(736, 216)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(80, 110)
        Me.PBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBox.TabIndex = 7
        Me.PBox.TabStop = False
        '
        'C_Besoin_Graphique
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(827, 335)
        Me.ControlBox = False
        Me.Controls.Add(Me.PBox)
        Me.Controls.Add(Me.PbComposant)
        Me.Controls.Add(Me.LblCommentaireComposant)
        Me.Controls.Add(Me.LblCommentaireLigne)
        Me.Controls.Add(Me.PBLigne)
        Me.Controls.Add(Me.PbTotal)
        Me.Controls.Add(Me.LblRef)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "C_Besoin_Graphique"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calcul des Besoins - Séquoia Polymorphic'Révolution"
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblRef As System.Windows.Forms.Label
    Friend WithEvents PbTotal As System.Windows.Forms.ProgressBar
    Friend WithEvents PBLigne As System.Windows.Forms.ProgressBar
    Friend WithEvents LblCommentaireLigne As System.Windows.Forms.Label
    Friend WithEvents LblCommentaireComposant As System.Windows.Forms.Label
    Friend WithEvents PbComposant As System.Windows.Forms.ProgressBar
    Friend WithEvents PBox As System.Windows.Forms.PictureBox
End Class
