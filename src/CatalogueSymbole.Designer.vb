<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CatalogueSymbole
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

    Friend WithEvents Panneau As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Annuler As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panneau = New System.Windows.Forms.FlowLayoutPanel()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Panneau
        '
        Me.Panneau.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panneau.AutoScroll = True
        Me.Panneau.BackColor = System.Drawing.Color.White
        Me.Panneau.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.Panneau.Location = New System.Drawing.Point(0, 0)
        Me.Panneau.Name = "Panneau"
        Me.Panneau.Size = New System.Drawing.Size(364, 420)
        Me.Panneau.TabIndex = 0
        Me.Panneau.WrapContents = False
        '
        'Annuler
        '
        Me.Annuler.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Annuler.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Annuler.Location = New System.Drawing.Point(138, 428)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(88, 28)
        Me.Annuler.TabIndex = 1
        Me.Annuler.Text = "Annuler"
        '
        'CatalogueSymbole
        '
        Me.CancelButton = Me.Annuler
        Me.ClientSize = New System.Drawing.Size(364, 464)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Panneau)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CatalogueSymbole"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Catalogue des symboles"
        Me.ResumeLayout(False)

    End Sub

End Class
