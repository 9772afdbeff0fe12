<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeuilleDidactique
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Explication As System.Windows.Forms.TextBox
    Friend WithEvents Précédent As System.Windows.Forms.Button
    Friend WithEvents Suivant As System.Windows.Forms.Button
    Friend WithEvents BoutonAide As System.Windows.Forms.Button
    Friend WithEvents Quitter As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Explication = New System.Windows.Forms.TextBox()
        Me.Précédent = New System.Windows.Forms.Button()
        Me.Suivant = New System.Windows.Forms.Button()
        Me.BoutonAide = New System.Windows.Forms.Button()
        Me.Quitter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Explication
        '
        Me.Explication.BackColor = System.Drawing.SystemColors.Window
        Me.Explication.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Explication.Location = New System.Drawing.Point(8, 8)
        Me.Explication.Multiline = True
        Me.Explication.Name = "Explication"
        Me.Explication.ReadOnly = True
        Me.Explication.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Explication.Size = New System.Drawing.Size(404, 200)
        Me.Explication.TabIndex = 4
        Me.Explication.TabStop = False
        '
        'Précédent
        '
        Me.Précédent.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Précédent.Location = New System.Drawing.Point(8, 220)
        Me.Précédent.Name = "Précédent"
        Me.Précédent.Size = New System.Drawing.Size(96, 30)
        Me.Précédent.TabIndex = 1
        Me.Précédent.Text = "Précédent"
        '
        'Suivant
        '
        Me.Suivant.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Suivant.Location = New System.Drawing.Point(110, 220)
        Me.Suivant.Name = "Suivant"
        Me.Suivant.Size = New System.Drawing.Size(96, 30)
        Me.Suivant.TabIndex = 0
        Me.Suivant.Text = "Suivant"
        '
        'BoutonAide
        '
        Me.BoutonAide.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonAide.Location = New System.Drawing.Point(214, 220)
        Me.BoutonAide.Name = "BoutonAide"
        Me.BoutonAide.Size = New System.Drawing.Size(96, 30)
        Me.BoutonAide.TabIndex = 2
        Me.BoutonAide.Text = "Aide"
        '
        'Quitter
        '
        Me.Quitter.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Quitter.Location = New System.Drawing.Point(316, 220)
        Me.Quitter.Name = "Quitter"
        Me.Quitter.Size = New System.Drawing.Size(96, 30)
        Me.Quitter.TabIndex = 3
        Me.Quitter.Text = "Quitter"
        '
        'FeuilleDidactique
        '
        Me.AcceptButton = Me.Suivant
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.Controls.Add(Me.Explication)
        Me.Controls.Add(Me.Quitter)
        Me.Controls.Add(Me.BoutonAide)
        Me.Controls.Add(Me.Suivant)
        Me.Controls.Add(Me.Précédent)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FeuilleDidactique"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Didacticiel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
