<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsHachures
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BoutonValider As System.Windows.Forms.Button
    Friend WithEvents Ecartement As System.Windows.Forms.NumericUpDown
    Friend WithEvents Alluminium As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Ecartement = New System.Windows.Forms.NumericUpDown()
        Me.BoutonValider = New System.Windows.Forms.Button()
        Me.Alluminium = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.Ecartement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(24, 47)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(84, 36)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "-60°"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(24, 83)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(84, 35)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "-45°"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(24, 118)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(84, 35)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "-30°"
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(24, 153)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(84, 36)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "30°"
        '
        'RadioButton5
        '
        Me.RadioButton5.Checked = True
        Me.RadioButton5.Location = New System.Drawing.Point(24, 189)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(84, 35)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "45°"
        '
        'RadioButton6
        '
        Me.RadioButton6.Location = New System.Drawing.Point(24, 224)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(84, 35)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.Text = "60°"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 35)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Angle"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(144, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 35)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Ecartement"
        '
        'Ecartement
        '
        Me.Ecartement.Location = New System.Drawing.Point(168, 47)
        Me.Ecartement.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.Ecartement.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Ecartement.Name = "Ecartement"
        Me.Ecartement.Size = New System.Drawing.Size(96, 35)
        Me.Ecartement.TabIndex = 8
        Me.Ecartement.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Ecartement.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'BoutonValider
        '
        Me.BoutonValider.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BoutonValider.Location = New System.Drawing.Point(168, 224)
        Me.BoutonValider.Name = "BoutonValider"
        Me.BoutonValider.Size = New System.Drawing.Size(120, 35)
        Me.BoutonValider.TabIndex = 9
        Me.BoutonValider.Text = "Valider"
        '
        'Alluminium
        '
        Me.Alluminium.Location = New System.Drawing.Point(176, 119)
        Me.Alluminium.Name = "Alluminium"
        Me.Alluminium.Size = New System.Drawing.Size(90, 33)
        Me.Alluminium.TabIndex = 10
        Me.Alluminium.Text = "Allu"
        '
        'OptionsHachures
        '
        Me.AcceptButton = Me.BoutonValider
        Me.AutoScaleBaseSize = New System.Drawing.Size(12, 28)
        Me.ClientSize = New System.Drawing.Size(323, 278)
        Me.ControlBox = False
        Me.Controls.Add(Me.Alluminium)
        Me.Controls.Add(Me.BoutonValider)
        Me.Controls.Add(Me.Ecartement)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButton6)
        Me.Controls.Add(Me.RadioButton5)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsHachures"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options des hachures"
        CType(Me.Ecartement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
