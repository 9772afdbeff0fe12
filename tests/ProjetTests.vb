Imports System.IO
Imports System.Reflection

''' <summary>
''' Jobs of the main window: project files (save, open, MiCôPlan 3 import), new project, options,
''' recent files and the context menu. The settings go to keys of their own (Appli is changed for
''' each test), so programs run by others on this machine do not meet them.
''' </summary>
<Collection("Programme")>
Public Class ProjetTests
    Implements IDisposable

    Private ReadOnly AncienneAppli As String = Appli
    Private ReadOnly AnciensRécents As Collection = FichiersRécents
    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "ProjetTests" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Appli = "VallevoProjetTests"
        FichiersRécents = New Collection
        Directory.CreateDirectory(Dossier)
        ToutFermer()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ToutFermer()
        Appli = AncienneAppli
        FichiersRécents = AnciensRécents
        Directory.Delete(Dossier, True)
    End Sub

    Private Shared Sub Appeler(Nom As String, ParamArray Args() As Object)
        GetType(FeuilleMère).GetMethod(Nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Fmère, Args)
    End Sub

    ''' <summary>
    ''' Answers each modal dialog that the next call opens (new project, message boxes) from a
    ''' timer on the program's thread, until Fin is called.
    ''' </summary>
    Private Shared Function Répondre(Réponse As Action(Of Form)) As Timer
        Dim T As New Timer With {.Interval = 150}
        AddHandler T.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If f IsNot Fmère AndAlso Not f.IsMdiChild AndAlso f.Visible AndAlso f.Modal Then Réponse(f)
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    Private Shared Function Planches() As List(Of Planche)
        Return Fmère.MdiChildren.OfType(Of Planche).ToList()
    End Function

    Private Shared Function Natures() As List(Of String)
        Dim L As New List(Of String)
        For Each o As Object In Géométrie
            L.Add(o.GetType.Name)
        Next
        Return L
    End Function

    ''' <summary>
    ''' One element of every kind, a zone among them, a sheet and the 3D window with a rotated
    ''' front view: all of it and the link come back after Sauvegarde then Fichier > Dernier.
    ''' </summary>
    <Fact>
    Public Sub EnregistrerPuisOuvrirRendToutLeProjet()
        Dim Fichier As String = Path.Combine(Dossier, "tout.cao")
        Dim Avant As List(Of String) = Nothing, Après As List(Of String) = Nothing
        Dim Vue(,) As Double = {{0, 0, -1}, {-1, 0, 0}, {0, 1, 0}}
        Dim VueLue(,) As Double = Nothing, Fenêtres As New List(Of String), Lien As Long, Zone As Zone = Nothing
        Sur(Sub()
                Fmère.MnuFenêtreNouveauDessin2D.PerformClick()
                Dim Tag As String = CStr(Planches()(0).Tag)
                Fmère.MnuFenêtreEspace3D.PerformClick()
                Vues4.VueF.Matrice = CType(Vue.Clone(), Double(,))
                Dim P As New Point3D(1, 2, 3) : P.Visible = True : P.Lien = 3
                Géométrie.Add(P)
                Dim D As New Droite(0, 1) : D.Pt0 = New Coordonnées(0, 0, 0) : D.Pt1 = New Coordonnées(10, 0, 5)
                Géométrie.Add(D)
                Dim C As New Cercle(New Point3D(0, 0, 0), New Point3D(10, 0, 0), New Point3D(0, 0, 10))
                Géométrie.Add(C)
                Dim Contour As New Collection From {New Point3D(0, 0, 0), New Point3D(5, 0, 0), New Point3D(5, 0, 5)}
                Géométrie.Add(New Zone(Contour, Color.Red, True, 128, Tag))
                Dim Pts As New Collection From {New Coordonnées(0, 0, 0), New Coordonnées(5, 0, 9), New Coordonnées(10, 0, 0)}
                Géométrie.Add(New Bézier(Pts))
                Dim L As New CourbeLT(New Collection)
                For Each Crd As Coordonnées In Pts : L.Lieu.Add(Crd) : Next
                L.Tangenter(Nothing) : L.Valider()
                Géométrie.Add(L)
                Dim SB As New SurfaceBézier(New Collection From {Pts})
                ReDim SB.Trame(1, 1)
                Géométrie.Add(SB)
                Dim S As New Surface(New Collection From {D, D})
                ReDim S.Trame(1, 1)
                Géométrie.Add(S)
                Géométrie.Add(New Plan(New Coordonnées(0, 0, 0), New Vecteur(0, 1, 0)))
                Dim Cte As New Cote : Cte.Type = 1 : Cte.Text = "10" : Cte.Format = "0.##" : Cte.Tag = Tag
                Géométrie.Add(Cte)
                Géométrie.Add(New Texte(New Coordonnées(1, 0, 1), "essai", Color.Black, True, Tag, Police, 0))
                Dim Smb As New Symbole(CType(Symboles(1), Symbole)) : Smb.Tag = Tag
                Géométrie.Add(Smb)
                Avant = Natures()
                Appeler("Sauvegarde", Fichier)
            End Sub)
        ToutFermer()
        Sur(Sub()
                Fmère.MnuFichierDernier.PerformClick()
                Après = Natures()
                For Each f As Form In Fmère.MdiChildren : Fenêtres.Add(f.GetType.Name) : Next
                VueLue = Vues4.VueF.Matrice
                Lien = CType(Géométrie(1), Point3D).Lien
                Zone = CType(Géométrie(4), Zone)
            End Sub)
        Assert.Equal(12, Avant.Count)
        Assert.Equal(Avant, Après)
        Assert.Equal(3, Zone.Contour.Count)
        Assert.Equal(128, Zone.Transparence)
        Assert.Equal(3, Lien)
        Assert.Equal({"Planche", "QuatreVues"}, Fenêtres.OrderBy(Function(n) n))
        Assert.Equal(Vue, VueLue)
    End Sub

    ''' <summary>
    ''' A hand-written MiCôPlan 3 file: one sheet, its points, lines, arcs, the six kinds of
    ''' dimension with the TypeCote values the sheets draw by, an ellipse, a curve and a text.
    ''' A red point stays red, and a dimension between a vertical and a horizontal line is one
    ''' of intersection (32).
    ''' </summary>
    <Fact>
    Public Sub OuvrirUnFichierMiCôPlan3()
        Dim Fichier As String = Path.Combine(Dossier, "ancien.cao")
        Dim Seg As String = "0,0,50,0,0,1"
        Dim Fin As String = ",60,20,60,25,""10"",-16777216"
        File.WriteAllLines(Fichier, {"""micoplan3.1"",297,""Arial"",10,0,3,4,#TRUE#",
            "1,10,20,-65536",
            "1,0,0,100,50,0,1,-16777216,0,1",
            "1,50,50,20,0,3.14,-16777216,1,2,1,1",
            "8",
            "1,0,0,10,0" & Fin,
            "2,5,5," & Seg & Fin,
            "3," & Seg & ",5,5" & Fin,
            "4," & Seg & ",1,1,0,10,50,10,0,1,2,2" & Fin,
            "4," & Seg & ",1,1,0,0,50,50,0,1,2,2" & Fin,
            "4,0,0,0,50,0,1,1,1,0,10,50,10,0,1,2,2" & Fin,
            "5,50,50,20" & Fin,
            "6,50,50,20,0,1.5" & Fin,
            "1,100,100,0,0.5,30,0,6.28,-16777216,0,1",
            "1,3,0,0,10,10,20,0,-16777216,0,1",
            "1,""MiCô"",-16777216,""Arial"",10,0,3,30,40"})
        Dim Types As New List(Of Byte), Natures_ As List(Of String) = Nothing, Titre As String = "", Couleur As Integer
        Sur(Sub()
                FichiersRécents.Add(Fichier)
                Dim T As Timer = Répondre(Sub(f) f.DialogResult = DialogResult.OK)
                Fmère.MnuFichierDernier.PerformClick()
                T.Dispose()
                Natures_ = Natures()
                For Each o As Object In Géométrie
                    If TypeOf o Is Cote Then Types.Add(CType(o, Cote).Type)
                Next
                Titre = Planches().Single().Dessin1.Titre
                Couleur = CType(Géométrie(1), Point3D).Couleur.ToArgb
            End Sub)
        Assert.Equal("MiCôPlan 3", Titre)
        Assert.Equal({"Point3D", "Droite", "Cercle", "Cote", "Cote", "Cote", "Cote", "Cote", "Cote", "Cote", "Cote", "CourbeLT", "CourbeLT", "Texte"}, Natures_)
        Assert.Equal(New Byte() {1, 2, 2, 31, 32, 32, 41, 42}, Types)
        Assert.Equal(Color.Red.ToArgb, Couleur)
    End Sub

    ''' <summary>
    ''' Fichier > Nouveau with each kind: the dialog sets up when it opens, so the sheets get a
    ''' title, a tag and the printer's paper size, and the unit stays set.
    ''' </summary>
    <Theory>
    <InlineData("Recommandé", 1, 0)>
    <InlineData("Initié", 3, 0)>
    <InlineData("Avancé", 0, 1)>
    Public Sub NouveauProjet(Genre As String, NombrePlanches As Integer, NombreVues3D As Integer)
        Dim Feuilles As New List(Of Planche), Vues3D As Integer, Format As String = ""
        Sur(Sub()
                NouveauParLeDialogue(Sub(Projet)
                                         Format = Projet.Imprimante.Text
                                         Dim Choix As RadioButton = If(Genre = "Recommandé", Projet.Recommandé, If(Genre = "Initié", Projet.Initié, Projet.Avancé))
                                         Choix.Checked = True
                                     End Sub)
                Feuilles = Planches()
                Vues3D = Fmère.MdiChildren.OfType(Of QuatreVues).Count
            End Sub)
        Assert.EndsWith(" x 210", Format)
        Assert.Equal(NombrePlanches, Feuilles.Count)
        Assert.Equal(NombreVues3D, Vues3D)
        Assert.True(Unité > 0)
        For Each p As Planche In Feuilles
            Assert.NotEqual("", If(p.Dessin1.Titre, ""))
            Assert.NotEqual("", CStr(If(p.Tag, "")))
            Assert.True(p.Dessin1.LargeurPapier > 0 And p.Dessin1.HauteurPapier > 0)
        Next
    End Sub

    ''' <summary>
    ''' Fichier > Nouveau on the program's thread: Réglage reads or sets the project dialog, which
    ''' is then validated from its Création tab; any other dialog is answered OK.
    ''' </summary>
    Private Shared Sub NouveauParLeDialogue(Réglage As Action(Of FeuilleProjet))
        Dim T As Timer = Répondre(Sub(f)
                                      Dim Projet As FeuilleProjet = TryCast(f, FeuilleProjet)
                                      If Projet Is Nothing Then f.DialogResult = DialogResult.OK : Exit Sub
                                      Réglage(Projet)
                                      Projet.TabControl1.SelectedTab = Projet.TabPage5
                                      Projet.BoutonValider.PerformClick()
                                  End Sub)
        Fmère.MnuFichierNouveau.PerformClick()
        T.Dispose()
    End Sub

    ''' <summary>
    ''' A project in a unit of 2.5 mm: Fichier > Nouveau opens on that unit, with the size shown
    ''' in it, and Valider keeps it.
    ''' </summary>
    <Fact>
    Public Sub NouveauProjetGardeUneUnitéAutre()
        Dim Montrée As String = "", Taille As String = "", Gardée As Double, Largeur As Double
        Dim AncienneUnité As Double = Unité
        Sur(Sub()
                Unité = 2.5
                NouveauParLeDialogue(Sub(Projet)
                                         Montrée = If(Projet.UnitéAutre.Checked, Projet.mmUnité.Text, "")
                                         Taille = Projet.TextBoxTaille.Text
                                     End Sub)
                Gardée = Unité
                Largeur = Espace.Xmaxi
                Unité = AncienneUnité
            End Sub)
        Assert.Equal(2.5, Numcara(Montrée))
        Assert.Equal(2.5, Gardée)
        ' The size shown, in units of 2.5 mm, is the width the project gets.
        Assert.Equal(Numcara(Taille) * 2.5, Largeur, 6)
    End Sub

    ''' <summary>
    ''' Options > Couleurs par défaut then Valider resets every colour, the LT curve and surface
    ''' ones too; the automatic loading chosen there is kept in the settings on closing.
    ''' </summary>
    <Fact>
    Public Sub OptionsCouleursParDéfautEtChargementAutomatique()
        Dim Lu As String = ""
        Dim AncienOCIA As Boolean = OptionChargementInitialAutomatique
        Sur(Sub()
                CouleurCourbeLT = Color.Black : CouleurIsoSurfaceLT = Color.Black : CouleurDroites = Color.Black
                Dim T As Timer = Répondre(Sub(f)
                                              Dim O As FeuilleOptions = TryCast(f, FeuilleOptions)
                                              If O Is Nothing Then Exit Sub
                                              O.TabControl1.SelectedTab = O.TabPage4
                                              O.BoutonCouleurDéfaut.PerformClick()
                                              O.Automatique.Checked = Not AncienOCIA
                                              O.BoutonValider.PerformClick()
                                          End Sub)
                Fmère.MnuOptions.PerformClick()
                T.Dispose()
                Appeler("FeuilleMère_Closing", Fmère, New System.ComponentModel.CancelEventArgs)
                Lu = GetSetting(Appli, "Option", "OCIA", "")
                OptionChargementInitialAutomatique = AncienOCIA
            End Sub)
        Assert.Equal(Color.FromArgb(0, 180, 0).ToArgb, CouleurDroites.ToArgb)
        Assert.Equal(Color.FromArgb(128, 128, 255).ToArgb, CouleurCourbeLT.ToArgb)
        Assert.Equal(Color.FromArgb(204, 230, 255).ToArgb, CouleurIsoSurfaceLT.ToArgb)
        Assert.Equal(CStr(Not AncienOCIA), Lu)
    End Sub

    ''' <summary>
    ''' Saving fills the recent list in the settings, newest first, and the right-click on the
    ''' empty window (on the MDI client under Mono) offers to clear it.
    ''' </summary>
    <Fact>
    Public Sub RécentsEnregistrésPuisEffacésParLeMenuContextuel()
        Dim Liste As String = "", Premier As String = "", Effacée As String = "", Menu As ContextMenu = Nothing
        Sur(Sub()
                Appeler("Sauvegarde", Path.Combine(Dossier, "a.cao"))
                Appeler("Sauvegarde", Path.Combine(Dossier, "b.cao"))
                Liste = GetSetting(Appli, "Récents", "Liste", "")
                Premier = GetSetting(Appli, "Récents", "Fichier1", "")
                Menu = Fmère.Controls.OfType(Of MdiClient).Single().ContextMenu
                Fmère.MenuItem1.PerformClick()
                Effacée = GetSetting(Appli, "Récents", "Liste", "")
            End Sub)
        Assert.Equal("2", Liste)
        Assert.Equal(Path.Combine(Dossier, "b.cao"), Premier)
        Assert.Same(Fmère.MenuContextuel, Menu)
        Assert.Equal("0", Effacée)
        Assert.Equal(0, FichiersRécents.Count)
    End Sub

    ''' <summary>
    ''' With a child window open, the Fichier menu it shows (a copy under Mono) gets the states
    ''' MnuFichier_Select sets: the open project cannot be reopened and unused slots are hidden.
    ''' </summary>
    <Fact>
    Public Sub LeMenuFichierDUneFenêtreAgrandieSuitLaListeDesRécents()
        Dim Dernier, Récent1, Récent2, Récent3 As Boolean
        Dim Premier As String = ""
        Sur(Sub()
                Fmère.MnuFenêtreNouveauDessin2D.PerformClick()
                Dim Fichier As MenuItem = Fmère.ActiveMdiChild.MergedMenu.MenuItems(0)
                Appeler("Sauvegarde", Path.Combine(Dossier, "a.cao"))
                Appeler("Sauvegarde", Path.Combine(Dossier, "b.cao"))
                Fichier.PerformSelect()
                Dim Récents As MenuItem = Fichier.MenuItems(Fmère.MnuFichierRécents.Index)
                Dernier = Fichier.MenuItems(Fmère.MnuFichierDernier.Index).Enabled
                Premier = Récents.MenuItems(0).Text
                Récent1 = Récents.MenuItems(0).Enabled
                Récent2 = Récents.MenuItems(1).Visible
                Récent3 = Récents.MenuItems(2).Visible
            End Sub)
        Assert.False(Dernier)
        Assert.Equal("b", Premier)
        Assert.False(Récent1)
        Assert.True(Récent2)
        Assert.False(Récent3)
    End Sub
End Class
