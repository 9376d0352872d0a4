<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamSequoiaFunction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParamSequoiaFunction))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dg = New System.Windows.Forms.DataGridView()
        Me.Paramètre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Valeur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CbFunction = New System.Windows.Forms.ComboBox()
        Me.BtnQuery = New System.Windows.Forms.Button()
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 55)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(237, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Tableau des variables de la fonction"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Nom de la fonction à éxécuter"
        '
        'Dg
        '
        Me.Dg.AllowUserToAddRows = False
        Me.Dg.AllowUserToDeleteRows = False
        Me.Dg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Paramètre, Me.Type, Me.Valeur})
        Me.Dg.Location = New System.Drawing.Point(12, 81)
        Me.Dg.Margin = New System.Windows.Forms.Padding(4)
        Me.Dg.Name = "Dg"
        Me.Dg.RowHeadersVisible = False
        Me.Dg.Size = New System.Drawing.Size(479, 335)
        Me.Dg.TabIndex = 9
        '
        'Paramètre
        '
        Me.Paramètre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Paramètre.Frozen = True
        Me.Paramètre.HeaderText = "Parametre"
        Me.Paramètre.Name = "Paramètre"
        Me.Paramètre.ReadOnly = True
        Me.Paramètre.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Paramètre.Width = 128
        '
        'Type
        '
        Me.Type.Frozen = True
        Me.Type.HeaderText = "Type"
        Me.Type.Name = "Type"
        Me.Type.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Valeur
        '
        Me.Valeur.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Valeur.HeaderText = "Valeur"
        Me.Valeur.Name = "Valeur"
        Me.Valeur.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CbFunction
        '
        Me.CbFunction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbFunction.DropDownHeight = 400
        Me.CbFunction.FormattingEnabled = True
        Me.CbFunction.IntegralHeight = False
        Me.CbFunction.Location = New System.Drawing.Point(12, 26)
        Me.CbFunction.Margin = New System.Windows.Forms.Padding(4)
        Me.CbFunction.Name = "CbFunction"
        Me.CbFunction.Size = New System.Drawing.Size(477, 24)
        Me.CbFunction.Sorted = True
        Me.CbFunction.TabIndex = 8
        '
        'BtnQuery
        '
        Me.BtnQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnQuery.Image = CType(resources.GetObject("BtnQuery.Image"), System.Drawing.Image)
        Me.BtnQuery.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnQuery.Location = New System.Drawing.Point(319, 423)
        Me.BtnQuery.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnQuery.Name = "BtnQuery"
        Me.BtnQuery.Size = New System.Drawing.Size(172, 28)
        Me.BtnQuery.TabIndex = 12
        Me.BtnQuery.Text = "Editeur de Requête"
        Me.BtnQuery.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnQuery.UseVisualStyleBackColor = True
        '
        'ParamSequoiaFunction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BtnQuery)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Dg)
        Me.Controls.Add(Me.CbFunction)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ParamSequoiaFunction"
        Me.Size = New System.Drawing.Size(508, 543)
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Dg As System.Windows.Forms.DataGridView
    Friend WithEvents CbFunction As System.Windows.Forms.ComboBox
    Friend WithEvents BtnQuery As System.Windows.Forms.Button
    Friend WithEvents Paramètre As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Type As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Valeur As Windows.Forms.DataGridViewTextBoxColumn
End Class
