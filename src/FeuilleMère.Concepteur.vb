' Main MDI window of a drawing application. It builds the menu bar and the context menu, then
' answers menu commands: it opens the single 3D four-view window or new 2D drawing sheets as child
' windows, starts a new project, saves the project, and shows help and the about box. The handlers
' share state such as Géométrie, Traçabilité, Racine, DernierChemin, Vues4 and Mode, so a new
' project clears the collections before its setup dialog opens. Open child windows are recognised
' by comparing their full type name as a string.
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form


#Region " Code généré par le Concepteur Windows Form "

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FeuilleMère))
        Me.MenuPrincipal = New System.Windows.Forms.MainMenu(Me.components)
        Me.MnuFichier = New System.Windows.Forms.MenuItem
        Me.MnuFichierOuvrir = New System.Windows.Forms.MenuItem
        Me.MnuFichierEnregistrer = New System.Windows.Forms.MenuItem
        Me.MnuFichierNouveau = New System.Windows.Forms.MenuItem
        Me.Séparateur2 = New System.Windows.Forms.MenuItem
        Me.MnuFichierDernier = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécents = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent1 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent2 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent3 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent4 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent5 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent6 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent7 = New System.Windows.Forms.MenuItem
        Me.MnuFichierRécent8 = New System.Windows.Forms.MenuItem
        Me.Séparateur1 = New System.Windows.Forms.MenuItem
        Me.MnuQuitter = New System.Windows.Forms.MenuItem
        Me.MnuEnregistrerTraçabilité = New System.Windows.Forms.MenuItem
        Me.MnuOptions = New System.Windows.Forms.MenuItem
        Me.MnuFenêtres = New System.Windows.Forms.MenuItem
        Me.MnuFenêtreEspace3D = New System.Windows.Forms.MenuItem
        Me.MnuFenêtreNouveauDessin2D = New System.Windows.Forms.MenuItem
        Me.MnuAide = New System.Windows.Forms.MenuItem
        Me.MnuAbout = New System.Windows.Forms.MenuItem
        Me.MnuModEmploi = New System.Windows.Forms.MenuItem
        Me.MnuDidactique2D = New System.Windows.Forms.MenuItem
        Me.MnuGuide = New System.Windows.Forms.MenuItem
        Me.MnuNorme = New System.Windows.Forms.MenuItem
        Me.MnuEffacerListe = New System.Windows.Forms.MenuItem
        Me.MenuContextuel = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuOCIA = New System.Windows.Forms.MenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'MenuPrincipal
        '
        Me.MenuPrincipal.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFichier, Me.MnuOptions, Me.MnuFenêtres, Me.MnuAide})
        '
        'MnuFichier
        '
        Me.MnuFichier.Index = 0
        Me.MnuFichier.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFichierOuvrir, Me.MnuFichierEnregistrer, Me.MnuFichierNouveau, Me.Séparateur2, Me.MnuFichierDernier, Me.MnuFichierRécents, Me.Séparateur1, Me.MnuQuitter, Me.MnuEnregistrerTraçabilité})
        Me.MnuFichier.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MnuFichier.Text = "Fichier"
        '
        'MnuFichierOuvrir
        '
        Me.MnuFichierOuvrir.Index = 0
        Me.MnuFichierOuvrir.Text = "Ouvrir"
        '
        'MnuFichierEnregistrer
        '
        Me.MnuFichierEnregistrer.Index = 1
        Me.MnuFichierEnregistrer.Text = "Enregistrer"
        '
        'MnuFichierNouveau
        '
        Me.MnuFichierNouveau.Index = 2
        Me.MnuFichierNouveau.Text = "Nouveau "
        '
        'Séparateur2
        '
        Me.Séparateur2.Index = 3
        Me.Séparateur2.Text = "-"
        '
        'MnuFichierDernier
        '
        Me.MnuFichierDernier.Index = 4
        Me.MnuFichierDernier.Text = "Dernier"
        '
        'MnuFichierRécents
        '
        Me.MnuFichierRécents.Index = 5
        Me.MnuFichierRécents.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFichierRécent1, Me.MnuFichierRécent2, Me.MnuFichierRécent3, Me.MnuFichierRécent4, Me.MnuFichierRécent5, Me.MnuFichierRécent6, Me.MnuFichierRécent7, Me.MnuFichierRécent8})
        Me.MnuFichierRécents.Text = "Récents"
        '
        'MnuFichierRécent1
        '
        Me.MnuFichierRécent1.Index = 0
        Me.MnuFichierRécent1.Text = "Récent1"
        '
        'MnuFichierRécent2
        '
        Me.MnuFichierRécent2.Index = 1
        Me.MnuFichierRécent2.Text = "Récent2"
        Me.MnuFichierRécent2.Visible = False
        '
        'MnuFichierRécent3
        '
        Me.MnuFichierRécent3.Index = 2
        Me.MnuFichierRécent3.Text = "Récent3"
        Me.MnuFichierRécent3.Visible = False
        '
        'MnuFichierRécent4
        '
        Me.MnuFichierRécent4.Index = 3
        Me.MnuFichierRécent4.Text = "Récent4"
        Me.MnuFichierRécent4.Visible = False
        '
        'MnuFichierRécent5
        '
        Me.MnuFichierRécent5.Index = 4
        Me.MnuFichierRécent5.Text = "Récent5"
        Me.MnuFichierRécent5.Visible = False
        '
        'MnuFichierRécent6
        '
        Me.MnuFichierRécent6.Index = 5
        Me.MnuFichierRécent6.Text = "Récent6"
        Me.MnuFichierRécent6.Visible = False
        '
        'MnuFichierRécent7
        '
        Me.MnuFichierRécent7.Index = 6
        Me.MnuFichierRécent7.Text = "Récent7"
        Me.MnuFichierRécent7.Visible = False
        '
        'MnuFichierRécent8
        '
        Me.MnuFichierRécent8.Index = 7
        Me.MnuFichierRécent8.Text = "Récent8"
        Me.MnuFichierRécent8.Visible = False
        '
        'Séparateur1
        '
        Me.Séparateur1.Index = 6
        Me.Séparateur1.MergeOrder = 1
        Me.Séparateur1.Text = "-"
        '
        'MnuQuitter
        '
        Me.MnuQuitter.Index = 7
        Me.MnuQuitter.MergeOrder = 1
        Me.MnuQuitter.Text = "Quitter"
        '
        'MnuEnregistrerTraçabilité
        '
        Me.MnuEnregistrerTraçabilité.Index = 8
        Me.MnuEnregistrerTraçabilité.Text = "Traçabilité"
        Me.MnuEnregistrerTraçabilité.Visible = False
        '
        'MnuOptions
        '
        Me.MnuOptions.Index = 1
        Me.MnuOptions.MergeOrder = 1
        Me.MnuOptions.Text = "Options"
        '
        'MnuFenêtres
        '
        Me.MnuFenêtres.Index = 2
        Me.MnuFenêtres.MdiList = True
        Me.MnuFenêtres.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFenêtreEspace3D, Me.MnuFenêtreNouveauDessin2D})
        Me.MnuFenêtres.MergeOrder = 1
        Me.MnuFenêtres.Text = "Fenêtres"
        '
        'MnuFenêtreEspace3D
        '
        Me.MnuFenêtreEspace3D.Index = 0
        Me.MnuFenêtreEspace3D.Text = "Espace 3D"
        '
        'MnuFenêtreNouveauDessin2D
        '
        Me.MnuFenêtreNouveauDessin2D.Index = 1
        Me.MnuFenêtreNouveauDessin2D.Text = "Nouveau dessin 2D"
        '
        'MnuAide
        '
        Me.MnuAide.Index = 3
        Me.MnuAide.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAbout, Me.MnuModEmploi, Me.MnuDidactique2D, Me.MnuGuide, Me.MnuNorme})
        Me.MnuAide.MergeOrder = 1
        Me.MnuAide.Text = "Aide"
        '
        'MnuAbout
        '
        Me.MnuAbout.Index = 0
        Me.MnuAbout.Text = "A propos de MiCôSystème"
        '
        'MnuModEmploi
        '
        Me.MnuModEmploi.Index = 1
        Me.MnuModEmploi.Text = "Manuel de référence"
        '
        'MnuDidactique2D
        '
        Me.MnuDidactique2D.Index = 2
        Me.MnuDidactique2D.Text = "Didactique 2D"
        '
        'MnuGuide
        '
        Me.MnuGuide.Index = 3
        Me.MnuGuide.Text = "Guide de l' utilisateur"
        Me.MnuGuide.Visible = False
        '
        'MnuNorme
        '
        Me.MnuNorme.Index = 4
        Me.MnuNorme.Text = "Normes de dessin industriel"
        '
        'MnuEffacerListe
        '
        Me.MnuEffacerListe.Index = -1
        Me.MnuEffacerListe.Text = "Effacer la liste des fichiers récents"
        '
        'MenuContextuel
        '
        Me.MenuContextuel.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MnuOCIA})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Effacer la liste des fichiers récents"
        '
        'MnuOCIA
        '
        Me.MnuOCIA.Index = 1
        Me.MnuOCIA.Text = "OCIA"
        '
        'FeuilleMère
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 19)
        Me.ClientSize = New System.Drawing.Size(1302, 628)
        Me.ContextMenu = Me.MenuContextuel
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Menu = Me.MenuPrincipal
        Me.Name = "FeuilleMère"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private Sub MnuQuitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuQuitter.Click
        HelpProvider1.SetHelpKeyword(Me, "Quitter")
        ' The main window is shown with ShowDialog, and Mono's Close does not end it; ending the
        ' dialog closes it, through Closing, on both runtimes.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Public Sub MnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAbout.Click
        ' When TexteAbout equals "EVALUATION", the Club dialog is shown modally before the about
        ' box.
        If TexteAbout = "EVALUATION" Then Club.ShowDialog()
        Dim dialogueAbout As New FeuilleAbout
        dialogueAbout.Label2.Text = "version " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
        dialogueAbout.Text = "Copyright JaltaRio-Soft"
        dialogueAbout.ShowDialog()
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is released
        ' here.
        dialogueAbout.Dispose()
    End Sub

    Private Sub MnuModEmploi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModEmploi.Click
        Help.ShowHelp(Me, ChmPath & "\Torbelia.chm")

    End Sub

  
    Private Sub MnuNouveauprojet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Effacement de la liste des éléments graphiques et des fenêtres
        If Me.ActiveMdiChild Is Nothing Then
        Else
            Dim Rep As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Nouveau projet")
            ' Yes saves to DernierChemin\Racine.cao, No goes on and discards the open windows, and
            ' Cancel leaves everything as it was.
            If Rep = MsgBoxResult.Yes Then Sauvegarde(DernierChemin & "\" & Racine & ".cao")
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
        End If
        ' Clears the geometry and history collections and the sheet counter before the options
        ' dialog opens, even when no child window was open.
        Géométrie = New Collection
        Traçabilité = New Collection
        NuméroPlanche = 0
        Dim nouveauprojet As New FeuilleOptions
        nouveauprojet.ShowDialog()
        nouveauprojet.Dispose()
    End Sub

    Private Sub MnuNouveauDessin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim TestVues4 As Boolean = False
        For Each f As Object In MDIChildren
            ' Matching on the type name string means renaming the class or its namespace silently
            ' turns this test off.
            If f.GetType().ToString() = "Vallevo.QuatreVues" Then TestVues4 = True
        Next
        If TestVues4 Then
            ' Relies on the shared Vues4 field pointing at the open four-view window found by the
            ' loop.
            Vues4.Activate()
            Mode = "MiCôPlan"
        Else
            FeuilleDessin = New Vallevo.Planche
            FeuilleDessin.MdiParent = Me
            ' Read as rows, the 3x3 matrix is an axis permutation with one sign change: row 0
            ' takes the first axis, row 1 takes minus the third and row 2 takes the second, giving
            ' a determinant of 1.
            FeuilleDessin.Dessin1.Matrice = New Double(2, 2) {}
            FeuilleDessin.Dessin1.Matrice(0, 0) = 1.0#
            FeuilleDessin.Dessin1.Matrice(2, 1) = 1.0#
            FeuilleDessin.Dessin1.Matrice(1, 2) = -1.0#
            FeuilleDessin.Dessin1.Profondeur = 0
            FeuilleDessin.Show()

        End If
    End Sub

    Private Sub MnuNouveauEspace3D_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim TestVues4 As Boolean = False
        For Each f As Object In MDIChildren
            If f.GetType().ToString() = "Vallevo.QuatreVues" Then TestVues4 = True
        Next
        If TestVues4 = False Then
            Vues4 = New QuatreVues
            Vues4.MdiParent = Me
            Vues4.Show()
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the Fenêtres menu opens. It hides "Espace 3D" while a four-view window
    ''' exists, because only one is created.
    ''' </summary>
    Private Sub MnuFenêtres_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFenêtres.Select
        HelpProvider1.SetHelpKeyword(Me, "Fenêtre")
        MnuFenêtreEspace3D.Visible = True
        For Each f As Object In MDIChildren

            If f.GetType().ToString() = "Vallevo.QuatreVues" Then MnuFenêtreEspace3D.Visible = False
        Next

        ' Opening this menu replaces every working point, curve, surface and selection object with
        ' a fresh empty one, so a half-made selection is lost.
        Point1 = New Point3D
        Point2 = New Point3D
        Point3 = New Point3D
        Droite1 = New Droite(0, 1)
        Cercle1 = New Cercle(0, 2 * Math.PI)
        Bézier1 = New Bézier(0, 1)
        SurfaceBézier1 = New SurfaceBézier(New Collection)
        Surface1 = New Surface(New Collection)
        CourbeLT1 = New CourbeLT(New Collection)
        Plan1 = New Plan
        Cote1 = New Cote
        Texte1 = New Texte
        Elément1 = New Object
        Elément2 = New Object
        EntitésSélectionnées = New Collection
        CopieMenu(MnuFenêtres, sender)
    End Sub


    Private Sub MnuFenêtreEspace3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFenêtreEspace3D.Click
        HelpProvider1.SetHelpKeyword(Me, "Fenêtres : Espace 3D")
        Dim TestVues4 As Boolean = False
        For Each f As Object In MDIChildren
            If f.GetType().ToString() = "Vallevo.QuatreVues" Then TestVues4 = True
        Next
        If TestVues4 = False Then
            Vues4 = New QuatreVues
            Vues4.MdiParent = Me
            Vues4.Show()
        End If
    End Sub

    Private Sub MnuFenêtreNouveauDessin2D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFenêtreNouveauDessin2D.Click
        HelpProvider1.SetHelpKeyword(Me, "Fenêtres : Nouveau dessin")
        If MDIChildren.Length > 0 Then
            'il y a une source de planche ou de plan
            Select Case Me.ActiveMdiChild.GetType().ToString()          'Type de la fenêtre

                Case "Vallevo.QuatreVues"

                    ' From the 3D window, no sheet is made here: Mode switches and a tooltip asks
                    ' the user to pick a view or plane.
                    Mode = "MiCôPlan"
                    Vues4.HelpProvider1.SetHelpKeyword(Vues4, "Fenêtres : Nouveau dessin")
                    Vues4.AfficheInfoBulle("Création de dessin" & vbCr & "Sélectionner une vue" & vbCr & "ou un plan")

                Case "Vallevo.Planche"     'Il y a déjà un dessin d'ouvert
                    Dim PlancheOrigine As Planche
                    PlancheOrigine = CType(Me.ActiveMdiChild, Vallevo.Planche)
                    'Instanciation du nouveau dessin
                    Dim FeuilleDessin As Planche
                    ' This local FeuilleDessin hides the shared field of the same name, so the
                    ' shared one is not changed in this branch.
                    FeuilleDessin = New Planche
                    FeuilleDessin.Dessin1.Matrice = New Double(2, 2) {}
                    For n As Integer = 0 To 2
                        For nn As Integer = 0 To 2
                            FeuilleDessin.Dessin1.Matrice(n, nn) = PlancheOrigine.Dessin1.Matrice(n, nn)
                        Next
                    Next
                    FeuilleDessin.Dessin1.LargeurPapier = PlancheOrigine.Dessin1.LargeurPapier
                    FeuilleDessin.Dessin1.HauteurPapier = PlancheOrigine.Dessin1.HauteurPapier
                    Dim Incrément As Double
                    ' The depth search moves away from zero. A depth of 0 counts as non-negative
                    ' and goes up.
                    If PlancheOrigine.Dessin1.Profondeur >= 0.0# Then Incrément = 1.0# Else Incrément = -1.0#
                    FeuilleDessin.Dessin1.Profondeur = PlancheOrigine.Dessin1.Profondeur
                    Dim FeuilleDejàExistante As Boolean
                    ' Steps the depth until no open sheet has the same depth and the same matrix
                    ' diagonal. FeuilleDejàExistante is True when the depth is free. Example:
                    ' origin depth 2, with a matching sheet at 3, tries 3 (taken), then 4, which
                    ' is kept. The new sheet is not yet a child, so it never matches itself.
                    Do
                        FeuilleDessin.Dessin1.Profondeur = FeuilleDessin.Dessin1.Profondeur + Incrément
                        FeuilleDejàExistante = True
                        For Each f As Object In MDIChildren
                            If f.GetType().ToString() = "Vallevo.Planche" Then
                                Dim FeuilleTest As Planche = CType(f, Vallevo.Planche)
                                If FeuilleTest.Dessin1.Profondeur = FeuilleDessin.Dessin1.Profondeur Then
                                    If FeuilleTest.Dessin1.Matrice(0, 0) = FeuilleDessin.Dessin1.Matrice(0, 0) And FeuilleTest.Dessin1.Matrice(1, 1) = FeuilleDessin.Dessin1.Matrice(1, 1) And FeuilleTest.Dessin1.Matrice(2, 2) = FeuilleDessin.Dessin1.Matrice(2, 2) Then FeuilleDejàExistante = False
                                End If
                            End If
                        Next
                    Loop Until FeuilleDejàExistante
                    Voir3D = True
                    FeuilleDessin.MdiParent = Me
                    FeuilleDessin.Show()
                    ' From here to the end of the handler, a failing statement is skipped and the
                    ' next one runs.
                    On Error Resume Next
                    FeuilleDessin.Formatage()
                    FeuilleDessin.Dessin1.EchDessin = PlancheOrigine.Dessin1.EchDessin
                    ' Computed after EchDessin is copied. For example, 0.5 × 2 × 1 gives a global
                    ' ratio of 1.
                    FeuilleDessin.Dessin1.RapportGlobal = FeuilleDessin.Dessin1.EchDessin * FeuilleDessin.Dessin1.EchEcran * FeuilleDessin.Dessin1.Zoom
                    FeuilleDessin.Dessin1.CentrageH = PlancheOrigine.Dessin1.CentrageH
                    FeuilleDessin.Dessin1.CentrageV = PlancheOrigine.Dessin1.CentrageV
                    FeuilleDessin.Dessin1.H0 = PlancheOrigine.Dessin1.H0
                    FeuilleDessin.Dessin1.V0 = PlancheOrigine.Dessin1.V0
                    FeuilleDessin.Dessin1.Encadrement()
                    FeuilleDessin.Refresh()

                    FeuilleDessin.HelpProvider1.SetHelpKeyword(FeuilleDessin, "Fenêtres : Nouveau dessin")


            End Select

        Else
            FeuilleDessin = New Planche
            FeuilleDessin.MdiParent = Me
            FeuilleDessin.Dessin1.Matrice = New Double(2, 2) {}
            FeuilleDessin.Dessin1.Matrice(0, 0) = 1
            FeuilleDessin.Dessin1.Matrice(2, 1) = 1
            FeuilleDessin.Dessin1.Matrice(1, 2) = -1
            ' With no child windows, the first sheet takes the project's current sheet number as
            ' its depth.
            FeuilleDessin.Dessin1.Profondeur = NuméroPlanche
            Voir3D = True
            FeuilleDessin.Show()
            ' Switching to Normal and back leaves the new child maximized inside the frame.
            FeuilleDessin.WindowState = FormWindowState.Normal
            FeuilleDessin.WindowState = FormWindowState.Maximized
            On Error Resume Next
            FeuilleDessin.Formatage()
            FeuilleDessin.Refresh()
            FeuilleDessin.HelpProvider1.SetHelpKeyword(FeuilleDessin, "Fenêtres : Nouveau dessin")
        End If

    End Sub

    Private Sub MnuFichierNouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFichierNouveau.Click
        'Effacement de la liste des éléments graphiques et des fenêtres
        HelpProvider1.SetHelpKeyword(Me, "Nouveau")
        If Me.ActiveMdiChild Is Nothing Then
        Else
            ' The save prompt appears only when the history holds more than one entry. Otherwise
            ' the open windows are closed without asking.
            If Traçabilité.Count > 1 Then
                Dim Rep As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Nouveau projet")
                If Rep = MsgBoxResult.Yes Then
                    ' "Nouveau" marks a project that has never been saved, so it goes through the
                    ' save dialog to get a name.
                    If Me.Racine = "Nouveau" Then
                        MnuFichierEnregistrer.PerformClick()
                    Else
                        Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                    End If
                End If

                If Rep = MsgBoxResult.Cancel Then Exit Sub
            End If
            ' MdiChildren returns an array, so disposing children while looping does not disturb
            ' the loop.
            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Me.Text = Appli
        End If
        Géométrie = New Collection
        Traçabilité = New Collection
        PetitPoucet()
        NuméroPlanche = 0
        ' Resets the project name and default file path to DernierChemin\Nouveau.cao before the
        ' project dialog opens.
        Racine = "Nouveau"
        Fichier = DernierChemin & "\" & Racine & ".cao"
        Me.Text = Racine
        Dim nouveauprojet As New FeuilleProjet
        nouveauprojet.ShowDialog()
        nouveauprojet.Dispose()
    End Sub

    Private Sub MnuFichierEnregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFichierEnregistrer.Click
        HelpProvider1.SetHelpKeyword(Me, "Enregistrer")
        Dim d As New SaveFileDialog
        d.InitialDirectory = DernierChemin
        d.FileName = Racine
        d.Title = "ENREGISTRER"
        d.Filter = "Fichiers de dessin (*.cao)|*.cao"
        ' With the *.cao filter, a name typed without an extension gets .cao appended by the
        ' dialog by default.
        If d.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The comparison is case-sensitive, so "plan.CAO" is rejected while "plan.cao" is
            ' saved and becomes the current Fichier.
            If System.IO.Path.GetExtension(d.FileName) = ".cao" Then
                Fichier = d.FileName
                Sauvegarde(d.FileName)
            Else
                MsgBox(System.IO.Path.GetFileName(d.FileName) & vbCr & "Nom de fichier incorrect" & vbCr & "(extension .cao attendue)", MsgBoxStyle.Critical, "FICHIER")
            End If
        End If
        d.Dispose()
    End Sub

End Class
