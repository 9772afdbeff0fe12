<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeuilleProjet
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Imprimante As System.Windows.Forms.TextBox
    Friend WithEvents Unité1 As System.Windows.Forms.RadioButton
    Friend WithEvents Unité10 As System.Windows.Forms.RadioButton
    Friend WithEvents Unité100 As System.Windows.Forms.RadioButton
    Friend WithEvents Unité1000 As System.Windows.Forms.RadioButton
    Friend WithEvents UnitéAutre As System.Windows.Forms.RadioButton
    Friend WithEvents mmUnité As System.Windows.Forms.TextBox
    Friend WithEvents FormatVertical As System.Windows.Forms.RadioButton
    Friend WithEvents FormatHorizontal As System.Windows.Forms.RadioButton
    Friend WithEvents TitreEspace As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTaille As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CadreFormat As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Initié As System.Windows.Forms.RadioButton
    Friend WithEvents Recommandé As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents BoutonValider As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Avancé As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FeuilleProjet))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Unité1 = New System.Windows.Forms.RadioButton()
        Me.Unité10 = New System.Windows.Forms.RadioButton()
        Me.mmUnité = New System.Windows.Forms.TextBox()
        Me.Unité100 = New System.Windows.Forms.RadioButton()
        Me.Unité1000 = New System.Windows.Forms.RadioButton()
        Me.UnitéAutre = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxTaille = New System.Windows.Forms.TextBox()
        Me.TitreEspace = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.FormatVertical = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FormatHorizontal = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CadreFormat = New System.Windows.Forms.GroupBox()
        Me.Imprimante = New System.Windows.Forms.TextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BoutonValider = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Avancé = New System.Windows.Forms.RadioButton()
        Me.Recommandé = New System.Windows.Forms.RadioButton()
        Me.Initié = New System.Windows.Forms.RadioButton()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.TabControl1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.CadreFormat.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.ItemSize = New System.Drawing.Size(130, 30)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(976, 470)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Location = New System.Drawing.Point(4, 34)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(968, 432)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Introduction"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(11, 248)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(892, 150)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = resources.GetString("Label16.Text")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(11, 139)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(943, 100)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 29)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(930, 100)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = resources.GetString("Label14.Text")
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Location = New System.Drawing.Point(4, 34)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(968, 432)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Unité"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Unité1)
        Me.GroupBox1.Controls.Add(Me.Unité10)
        Me.GroupBox1.Controls.Add(Me.mmUnité)
        Me.GroupBox1.Controls.Add(Me.Unité100)
        Me.GroupBox1.Controls.Add(Me.Unité1000)
        Me.GroupBox1.Controls.Add(Me.UnitéAutre)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(425, 250)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Unité utilisée pour le dialogue"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(274, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 35)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "mm"
        '
        'Unité1
        '
        Me.Unité1.Checked = True
        Me.Unité1.Location = New System.Drawing.Point(66, 39)
        Me.Unité1.Name = "Unité1"
        Me.Unité1.Size = New System.Drawing.Size(179, 36)
        Me.Unité1.TabIndex = 0
        Me.Unité1.TabStop = True
        Me.Unité1.Text = "Millimètre"
        '
        'Unité10
        '
        Me.Unité10.Location = New System.Drawing.Point(66, 70)
        Me.Unité10.Name = "Unité10"
        Me.Unité10.Size = New System.Drawing.Size(179, 35)
        Me.Unité10.TabIndex = 1
        Me.Unité10.Text = "Centimètre"
        '
        'mmUnité
        '
        Me.mmUnité.Enabled = False
        Me.mmUnité.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mmUnité.Location = New System.Drawing.Point(162, 190)
        Me.mmUnité.Name = "mmUnité"
        Me.mmUnité.Size = New System.Drawing.Size(102, 26)
        Me.mmUnité.TabIndex = 5
        Me.mmUnité.Text = "25.4"
        Me.mmUnité.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Unité100
        '
        Me.Unité100.Location = New System.Drawing.Point(66, 101)
        Me.Unité100.Name = "Unité100"
        Me.Unité100.Size = New System.Drawing.Size(179, 35)
        Me.Unité100.TabIndex = 2
        Me.Unité100.Text = "Décimètre"
        '
        'Unité1000
        '
        Me.Unité1000.Location = New System.Drawing.Point(66, 132)
        Me.Unité1000.Name = "Unité1000"
        Me.Unité1000.Size = New System.Drawing.Size(179, 35)
        Me.Unité1000.TabIndex = 3
        Me.Unité1000.Text = "Mètre"
        '
        'UnitéAutre
        '
        Me.UnitéAutre.Location = New System.Drawing.Point(66, 190)
        Me.UnitéAutre.Name = "UnitéAutre"
        Me.UnitéAutre.Size = New System.Drawing.Size(115, 35)
        Me.UnitéAutre.TabIndex = 4
        Me.UnitéAutre.Text = "Autre :"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(13, 335)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(461, 75)
        Me.Label19.TabIndex = 9
        Me.Label19.Text = "REMARQUE: " & vbCrLf & "Les angles sont exprimés en degrés décimaux." & vbCrLf & "Par exemple : 2 degrés et 30 minutes s'écrivent 2,5°"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(474, 148)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(496, 200)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = resources.GetString("Label18.Text")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(474, 42)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(503, 75)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "L'unité de mesure est utilisée pour l'aquisition numérique " & vbCrLf & "de longueurs, rayons, distances et coordonnées. C'est " & vbCrLf & "cette même unité qui sert à afficher la valeur des cotes."
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TextBoxTaille)
        Me.TabPage2.Controls.Add(Me.TitreEspace)
        Me.TabPage2.Location = New System.Drawing.Point(4, 34)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(968, 432)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Espace"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(70, 307)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(810, 75)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(67, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(777, 125)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(274, 232)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(302, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Entrer la taille réelle de l'objet "
        '
        'TextBoxTaille
        '
        Me.TextBoxTaille.Location = New System.Drawing.Point(637, 228)
        Me.TextBoxTaille.Name = "TextBoxTaille"
        Me.TextBoxTaille.Size = New System.Drawing.Size(113, 30)
        Me.TextBoxTaille.TabIndex = 1
        Me.TextBoxTaille.Text = "257"
        Me.TextBoxTaille.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TitreEspace
        '
        Me.TitreEspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitreEspace.Location = New System.Drawing.Point(760, 225)
        Me.TitreEspace.Name = "TitreEspace"
        Me.TitreEspace.Size = New System.Drawing.Size(85, 35)
        Me.TitreEspace.TabIndex = 0
        Me.TitreEspace.Text = "mm"
        Me.TitreEspace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.CadreFormat)
        Me.TabPage3.Location = New System.Drawing.Point(4, 34)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(968, 432)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Dessin"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.FormatVertical)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.FormatHorizontal)
        Me.GroupBox2.Location = New System.Drawing.Point(29, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(987, 118)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ORIENTATION"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(234, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(659, 25)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Portrait si votre projet est plus haut que large., Paysage dans les autres cas"
        '
        'FormatVertical
        '
        Me.FormatVertical.Location = New System.Drawing.Point(14, 31)
        Me.FormatVertical.Name = "FormatVertical"
        Me.FormatVertical.Size = New System.Drawing.Size(205, 35)
        Me.FormatVertical.TabIndex = 9
        Me.FormatVertical.Text = "Portrait"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(290, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(518, 29)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Sélectionner le sens (horizontal ou vertical)"
        '
        'FormatHorizontal
        '
        Me.FormatHorizontal.Checked = True
        Me.FormatHorizontal.Location = New System.Drawing.Point(14, 63)
        Me.FormatHorizontal.Name = "FormatHorizontal"
        Me.FormatHorizontal.Size = New System.Drawing.Size(205, 35)
        Me.FormatHorizontal.TabIndex = 10
        Me.FormatHorizontal.TabStop = True
        Me.FormatHorizontal.Text = "Paysage"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(320, 161)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(488, 225)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'CadreFormat
        '
        Me.CadreFormat.Controls.Add(Me.Imprimante)
        Me.CadreFormat.Location = New System.Drawing.Point(29, 161)
        Me.CadreFormat.Name = "CadreFormat"
        Me.CadreFormat.Size = New System.Drawing.Size(238, 153)
        Me.CadreFormat.TabIndex = 11
        Me.CadreFormat.TabStop = False
        Me.CadreFormat.Text = "FORMAT"
        '
        'Imprimante
        '
        Me.Imprimante.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Imprimante.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Imprimante.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Imprimante.Location = New System.Drawing.Point(3, 127)
        Me.Imprimante.Name = "Imprimante"
        Me.Imprimante.ReadOnly = True
        Me.Imprimante.Size = New System.Drawing.Size(232, 23)
        Me.Imprimante.TabIndex = 4
        Me.Imprimante.Text = "Par défaut"
        Me.Imprimante.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Controls.Add(Me.BoutonValider)
        Me.TabPage5.Controls.Add(Me.GroupBox3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 34)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(968, 432)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Création"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(29, 206)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(855, 150)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'BoutonValider
        '
        Me.BoutonValider.Location = New System.Drawing.Point(701, 359)
        Me.BoutonValider.Name = "BoutonValider"
        Me.BoutonValider.Size = New System.Drawing.Size(190, 46)
        Me.BoutonValider.TabIndex = 3
        Me.BoutonValider.Text = "VALIDER"
        Me.BoutonValider.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Avancé)
        Me.GroupBox3.Controls.Add(Me.Recommandé)
        Me.GroupBox3.Controls.Add(Me.Initié)
        Me.GroupBox3.Location = New System.Drawing.Point(24, 18)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(929, 171)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Type de dossier"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(64, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(346, 29)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Sélectionner un dossier type"
        '
        'Avancé
        '
        Me.Avancé.AutoSize = True
        Me.Avancé.Location = New System.Drawing.Point(475, 107)
        Me.Avancé.Name = "Avancé"
        Me.Avancé.Size = New System.Drawing.Size(273, 29)
        Me.Avancé.TabIndex = 2
        Me.Avancé.Text = "Modélisation 3D   (Avancé)"
        Me.Avancé.UseVisualStyleBackColor = True
        '
        'Recommandé
        '
        Me.Recommandé.AutoSize = True
        Me.Recommandé.Checked = True
        Me.Recommandé.Location = New System.Drawing.Point(475, 31)
        Me.Recommandé.Name = "Recommandé"
        Me.Recommandé.Size = New System.Drawing.Size(392, 29)
        Me.Recommandé.TabIndex = 0
        Me.Recommandé.TabStop = True
        Me.Recommandé.Text = "Une planche: vue de face (recommandé)"
        Me.Recommandé.UseVisualStyleBackColor = True
        '
        'Initié
        '
        Me.Initié.AutoSize = True
        Me.Initié.Location = New System.Drawing.Point(475, 69)
        Me.Initié.Name = "Initié"
        Me.Initié.Size = New System.Drawing.Size(455, 29)
        Me.Initié.TabIndex = 1
        Me.Initié.Text = "Trois planches: vue de face, de profil, de dessus"
        Me.Initié.UseVisualStyleBackColor = True
        '
        'FeuilleProjet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(11, 25)
        Me.ClientSize = New System.Drawing.Size(978, 472)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FeuilleProjet"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CREATION DE PROJET"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.CadreFormat.ResumeLayout(False)
        Me.CadreFormat.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
