<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecondPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SecondPanel))
        Me.Pnl_ToolStrip = New System.Windows.Forms.Panel()
        Me.Pnl_Tc = New System.Windows.Forms.Panel()
        Me.PolyMenu = New PolymorpheRévolution.PolyMenu2()
        Me.Pnl_ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pnl_ToolStrip
        '
        Me.Pnl_ToolStrip.Controls.Add(Me.PolyMenu)
        Me.Pnl_ToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl_ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_ToolStrip.Name = "Pnl_ToolStrip"
        Me.Pnl_ToolStrip.Size = New System.Drawing.Size(926, 103)
        Me.Pnl_ToolStrip.TabIndex = 0
        '
        'Pnl_Tc
        '
        Me.Pnl_Tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pnl_Tc.Location = New System.Drawing.Point(0, 103)
        Me.Pnl_Tc.Name = "Pnl_Tc"
        Me.Pnl_Tc.Size = New System.Drawing.Size(926, 564)
        Me.Pnl_Tc.TabIndex = 1
        '
        'PolyMenu
        '
        Me.PolyMenu.ActionList = resources.GetString("PolyMenu.ActionList")
        Me.PolyMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PolyMenu.DVisible = False
        Me.PolyMenu.Location = New System.Drawing.Point(0, 0)
        Me.PolyMenu.Margin = New System.Windows.Forms.Padding(4)
        Me.PolyMenu.Name = "PolyMenu"
        Me.PolyMenu.ShowMainMenu = True
        Me.PolyMenu.Size = New System.Drawing.Size(926, 103)
        Me.PolyMenu.TabIndex = 0
        Me.PolyMenu.ViewGeneralMenu = False
        '
        'SecondPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(926, 667)
        Me.Controls.Add(Me.Pnl_Tc)
        Me.Controls.Add(Me.Pnl_ToolStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "SecondPanel"
        Me.Text = "Séquoia Polymorphic'Révolution"
        Me.Pnl_ToolStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pnl_ToolStrip As Panel
    Friend WithEvents Pnl_Tc As Panel
    Public WithEvents PolyMenu As PolymorpheRévolution.PolyMenu2
End Class
