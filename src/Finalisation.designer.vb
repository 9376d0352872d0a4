<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Finalisation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Finalisation))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TxtPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtInstanceSQL = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.TsInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSPb = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(508, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(27, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TxtPath
        '
        Me.TxtPath.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TxtPath.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.TxtPath.Location = New System.Drawing.Point(133, 6)
        Me.TxtPath.Name = "TxtPath"
        Me.TxtPath.Size = New System.Drawing.Size(369, 20)
        Me.TxtPath.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 26)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Chemin des données " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "par défaut"
        '
        'BtnStart
        '
        Me.BtnStart.Image = CType(resources.GetObject("BtnStart.Image"), System.Drawing.Image)
        Me.BtnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStart.Location = New System.Drawing.Point(316, 63)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(186, 28)
        Me.BtnStart.TabIndex = 4
        Me.BtnStart.Text = "Finaliser l'installation de Séquoia"
        Me.BtnStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 26)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Instance SQL Server" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "par défaut"
        '
        'TxtInstanceSQL
        '
        Me.TxtInstanceSQL.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TxtInstanceSQL.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.TxtInstanceSQL.Location = New System.Drawing.Point(133, 37)
        Me.TxtInstanceSQL.Name = "TxtInstanceSQL"
        Me.TxtInstanceSQL.Size = New System.Drawing.Size(369, 20)
        Me.TxtInstanceSQL.TabIndex = 7
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsInfo, Me.TSPb})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 98)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(542, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'TsInfo
        '
        Me.TsInfo.Name = "TsInfo"
        Me.TsInfo.Size = New System.Drawing.Size(394, 17)
        Me.TsInfo.Spring = True
        Me.TsInfo.Text = "Cliquez sur le bouton Finaliser si vous accepter les valeurs par défaut."
        Me.TsInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TSPb
        '
        Me.TSPb.Name = "TSPb"
        Me.TSPb.Size = New System.Drawing.Size(100, 16)
        '
        'Finalisation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 120)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TxtInstanceSQL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtPath)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Finalisation"
        Me.Text = "Finalisation de l'installation"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TxtPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtInstanceSQL As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TsInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSPb As System.Windows.Forms.ToolStripProgressBar
End Class
