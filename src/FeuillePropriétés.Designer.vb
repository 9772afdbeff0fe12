<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeuillePropriétés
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FeuillePropriétés))
        Me.ZoneTexte = New System.Windows.Forms.RichTextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu2D = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu3D = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPapier = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCouleur = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFigure = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ZoneTexte
        '
        Me.ZoneTexte.BackColor = System.Drawing.Color.White
        Me.ZoneTexte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZoneTexte.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoneTexte.Location = New System.Drawing.Point(0, 24)
        Me.ZoneTexte.Name = "ZoneTexte"
        Me.ZoneTexte.ReadOnly = True
        Me.ZoneTexte.ShowSelectionMargin = True
        Me.ZoneTexte.Size = New System.Drawing.Size(359, 394)
        Me.ZoneTexte.TabIndex = 1
        Me.ZoneTexte.Text = ""
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu2D, Me.Menu3D, Me.MenuPapier, Me.MenuCouleur, Me.MenuFigure, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(359, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Menu2D
        '
        Me.Menu2D.Name = "Menu2D"
        Me.Menu2D.Size = New System.Drawing.Size(32, 20)
        Me.Menu2D.Text = "2D"
        '
        'Menu3D
        '
        Me.Menu3D.Name = "Menu3D"
        Me.Menu3D.Size = New System.Drawing.Size(32, 20)
        Me.Menu3D.Text = "3D"
        '
        'MenuPapier
        '
        Me.MenuPapier.Name = "MenuPapier"
        Me.MenuPapier.Size = New System.Drawing.Size(49, 20)
        Me.MenuPapier.Text = "Papier"
        '
        'MenuCouleur
        '
        Me.MenuCouleur.Name = "MenuCouleur"
        Me.MenuCouleur.Size = New System.Drawing.Size(56, 20)
        Me.MenuCouleur.Text = "Couleur"
        '
        'MenuFigure
        '
        Me.MenuFigure.Name = "MenuFigure"
        Me.MenuFigure.Size = New System.Drawing.Size(49, 20)
        Me.MenuFigure.Text = "Figure"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(12, 20)
        '
        'FeuillePropriétés
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(359, 418)
        Me.Controls.Add(Me.ZoneTexte)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(500, 100)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FeuillePropriétés"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PROPRIETES"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ZoneTexte As System.Windows.Forms.RichTextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu2D As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCouleur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFigure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu3D As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPapier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
