Imports System.Linq

''' <summary>
''' One job of each group of the 3D window, run as its menu sets it and as the views send clicks.
''' </summary>
<Collection("Programme")>
Public Class Espace3DTravauxTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        FinRéponses()
    End Sub
    ''' <summary>
    ''' Every point the tests add goes through here, so it is Visible before it joins Géométrie.
    ''' </summary>
    Private Shared Function P(ByVal X#, ByVal Y#, ByVal Z#) As Point3D
        Dim Pt As New Point3D(X, Y, Z)
        Pt.Visible = True
        Return Pt
    End Function

    <Fact>
    Public Sub PointageEnDeuxVuesPuisParCoordonnées()
        Dim F As QuatreVues = Ouvrir()
        Dim Points As New List(Of Point3D)
        Sur(Sub()
                Outil(F, 0)
                F.MnuPointPointage.PerformClick()
                ' The top-view click gives X 10 and Y 20, and the front-view click gives Z 30, so
                ' one point (10, 20, 30) is made from the two clicks.
                ClicVue(F.VueD, 10, 20, 0)
                ClicVue(F.VueF, 10, 0, 30)
                ' The answer is set before the menu click because the point editor opens during
                ' that click; it fills X, Y and Z with 1, 2 and 3.
                Répondre(Sub(d As Form)
                             Dim E As EditeurPoint = d
                             E.ValX = 1 : E.valY = 2 : E.valZ = 3
                         End Sub)
                F.MnuCréationPointCoordonnées.PerformClick()
                Points = Éléments(Of Point3D)()
            End Sub)
        Assert.Equal(2, Points.Count)
        ' A precision of 0 compares after rounding to whole numbers, so the Y and Z taken from
        ' clicks may be off by less than half a unit.
        Assert.Equal(20, Points(0).Y, 0)
        Assert.Equal(30, Points(0).Z, 0)
        Assert.Equal(3, Points(1).Z, 6)
    End Sub

    <Fact>
    Public Sub DroiteParallèleParUnPoint()
        Dim F As QuatreVues = Ouvrir()
        Dim Droites As New List(Of Droite)
        Sur(Sub()
                Géométrie.Add(Ligne(0, 0, 0, 40, 0, 0))
                Géométrie.Add(P(20, 20, 0))
                Outil(F, 1)
                F.MnuCréationDroiteParallèle.PerformClick()
                ' The first click picks the line along X at (30, 0, 0), and the second picks the
                ' point (20, 20, 0) that the parallel passes through.
                ClicVue(F.VueD, 30, 0, 0)
                ClicVue(F.VueD, 20, 20, 0)
                Droites = Éléments(Of Droite)()
            End Sub)
        Assert.Equal(2, Droites.Count)
        ' The original line counts among the Droite elements, so the new parallel is the second
        ' one, and both of its ends have Y 20.
        Assert.Equal(20, Droites(1).Pt0.Y, 6)
        Assert.Equal(20, Droites(1).Pt1.Y, 6)
    End Sub

    <Fact>
    Public Sub CercleAutourDUnAxeParUnPoint()
        Dim F As QuatreVues = Ouvrir()
        Dim Cercles As New List(Of Cercle)
        Sur(Sub()
                Géométrie.Add(Ligne(0, 0, 0, 0, 0, 40))
                Géométrie.Add(P(10, 0, 20))
                Outil(F, 2)
                F.MnuCréationCercleAxeRayon.PerformClick()
                ' The first click picks the Z axis line at height 25, and the second picks the
                ' point (10, 0, 20).
                ClicVue(F.VueF, 0, 0, 25)
                ClicVue(F.VueF, 10, 0, 20)
                Cercles = Éléments(Of Cercle)()
            End Sub)
        Assert.Single(Cercles)
        ' The radius is the point's distance from the axis: (10, 0, 20) lies 10 from the Z axis.
        Assert.Equal(10, Cercles(0).Rayon, 6)
    End Sub

    <Fact>
    Public Sub CourbeParTroisPointsPuisHélice()
        Dim F As QuatreVues = Ouvrir()
        Dim Courbes As New List(Of CourbeLT)
        Sur(Sub()
                Géométrie.Add(P(0, 0, 0))
                Géométrie.Add(P(20, 10, 0))
                Géométrie.Add(P(40, 0, 0))
                Outil(F, 3)
                F.MnuCourbeLieu.PerformClick()
                ClicVue(F.VueD, 0, 0, 0)
                ClicVue(F.VueD, 20, 10, 0)
                ClicVue(F.VueD, 40, 0, 0)
                ' Enter ends the list of picked points after three clicks, so the first curve's
                ' Lieu holds exactly those three points.
                ToucheEspace(F, Keys.Enter)
                Géométrie.Add(Ligne(0, -30, 0, 0, -30, 40))
                F.MnuCourbeHélice.PerformClick()
                ' The two answers, 10 and 2, are given to the helix dialogs in this order before
                ' the axis at (0, -30) and the point (20, 10, 0) are clicked.
                Répondre(Valeur(10), Valeur(2))
                ClicVue(F.VueF, 0, -30, 20)
                ClicVue(F.VueD, 20, 10, 0)
                Courbes = Éléments(Of CourbeLT)()
            End Sub)
        Assert.Equal(2, Courbes.Count)
        Assert.Equal(3, Courbes(0).Lieu.Count)
        Assert.Equal(25, Courbes(1).Lieu.Count)
    End Sub

    <Fact>
    Public Sub IntersectionDUnPlanAvecUneSurfaceMiCôEtUneSurfaceDeBézierGardeLesDeuxCourbes()
        Dim F As QuatreVues = Ouvrir()
        Dim Courbes As New List(Of CourbeLT)
        Sur(Sub()
                Géométrie.Add(Nappe())
                Dim Réseaux As New Collection
                For Y As Integer = 0 To 20 Step 10
                    ' Each row of the Bézier grid is a Collection of three nodes at X 60, 70 and
                    ' 80 with Z 0, 5 and 0, and the rows lie at Y 0, 10 and 20.
                    Réseaux.Add(New Collection From {New Coordonnées(60, Y, 0), New Coordonnées(70, Y, 5), New Coordonnées(80, Y, 0)})
                Next
                Dim SB As New SurfaceBézier(Réseaux)
                ' The surface is made Valider and Visible before it joins Géométrie.
                SB.Valider()
                SB.Visible = True
                Géométrie.Add(SB)
                ' The plane passes between the nodes of both grids.
                Dim Pl As New Plan(New Coordonnées(0, 13, 0), New Vecteur(0, 1, 0))
                Pl.Visible = True
                Géométrie.Add(Pl)
                Outil(F, 3)
                F.MnuCourbeIntersection.PerformClick()
                ' Both surfaces are picked at a node of their grid, then the plane.
                ClicVue(F.VueD, 20, 20, 10)
                ClicVue(F.VueD, 70, 10, 2.5)
                ClicVue(F.VueF, Coin(Pl))
                Courbes = Éléments(Of CourbeLT)()
            End Sub)
        ' One curve on each surface, both in the plane.
        Assert.Equal(2, Courbes.Count)
        ' Lieu is enumerated as Object, so it is cast to Coordonnées. The X limits tell the curves
        ' apart: the first surface lies at X 40 or less, the Bézier one at X 60 or more.
        Assert.Contains(Courbes, Function(C) C.Lieu.Cast(Of Coordonnées).All(Function(Q) Q.X <= 40))
        Assert.Contains(Courbes, Function(C) C.Lieu.Cast(Of Coordonnées).All(Function(Q) Q.X >= 60))
        Assert.All(Courbes, Sub(C) Assert.All(C.Lieu.Cast(Of Coordonnées), Sub(Q) Assert.Equal(13, Q.Y, 6)))
    End Sub

    <Fact>
    Public Sub SurfaceParSesCourbesPuisRévolution()
        Dim F As QuatreVues = Ouvrir()
        Dim Surfaces As New List(Of Surface)
        Sur(Sub()
                Géométrie.Add(Courbe(New Coordonnées(0, 0, 0), New Coordonnées(20, 0, 10), New Coordonnées(40, 0, 0)))
                Géométrie.Add(Courbe(New Coordonnées(0, 40, 0), New Coordonnées(20, 40, 10), New Coordonnées(40, 40, 0)))
                Outil(F, 4)
                F.MnuSurfaceLieux.PerformClick()
                ' Each of the two curves, lying at Y 0 and Y 40, is picked at its middle (20, y,
                ' 0), and Enter then ends the pick.
                ClicVue(F.VueD, 20, 0, 0)
                ClicVue(F.VueD, 20, 40, 0)
                ToucheEspace(F, Keys.Enter)
                ' The curves of a surface are hidden once it is made; another profile is drawn.
                Géométrie.Add(Ligne(-20, 0, 0, -20, 40, 0))
                Géométrie.Add(Ligne(0, 0, 0, 10, 40, 0))
                F.MnuSurfaceRévolution.PerformClick()
                ' This click picks the axis line at X -20.
                ClicVue(F.VueD, -20, 30, 0)
                ' A click beside everything, then on the axis again, picks no profile: the axis
                ' stays out of the profile pick.
                ClicVue(F.VueD, 30, -30, 0)
                ClicVue(F.VueD, -20, 10, 0)
                ' (5, 20, 0) lies on the profile from (0, 0, 0) to (10, 40, 0), since at Y 20 that
                ' line has X 5.
                ClicVue(F.VueD, 5, 20, 0)
                Surfaces = Éléments(Of Surface)()
            End Sub)
        Assert.Equal(2, Surfaces.Count)
        Assert.Equal(2, Surfaces(0).Génératrices.Count)
        Assert.Equal(25, Surfaces(1).Génératrices.Count)
        ' Génératrice 1 is expected to end at X 10, the X of the profile's end (10, 40, 0).
        Assert.Equal(10, CType(Surfaces(1).Génératrices(1), Droite).Pt1.X, 6)
    End Sub

    <Fact>
    Public Sub PlanParTroisPointsPuisPointDansLePlan()
        Dim F As QuatreVues = Ouvrir()
        Dim Plans As New List(Of Plan), Points As New List(Of Point3D)
        Sur(Sub()
                Géométrie.Add(P(0, 0, 10))
                Géométrie.Add(P(40, 0, 10))
                Géométrie.Add(P(0, 40, 10))
                Outil(F, 5)
                F.MnuCréationPlan3points.PerformClick()
                ClicVue(F.VueD, 0, 0, 10)
                ClicVue(F.VueD, 40, 0, 10)
                ClicVue(F.VueD, 0, 40, 10)
                F.MnuPointDansPlan.PerformClick()
                ' Géométrie(4) is the plane, added after the three points; clicking its corner
                ' picks it, and the next click gives the point to bring into it.
                ClicVue(F.VueD, Coin(Géométrie(4)))
                ClicVue(F.VueD, 30, 30, 0)
                Plans = Éléments(Of Plan)()
                Points = Éléments(Of Point3D)()
            End Sub)
        Assert.Single(Plans)
        ' For the plane z = 10 the unit normal is (0, 0, 1) or (0, 0, -1), so D * c is 10 with
        ' either sign: 10 * 1 or -10 * -1.
        Assert.Equal(10, Plans(0).D * Plans(0).c, 6)
        Assert.Equal(4, Points.Count)
        ' Three points were given and one was added; the new point, clicked at Z 0, lands at Z 10,
        ' in the plane.
        Assert.Equal(10, Points(3).Z, 6)
    End Sub

    <Fact>
    Public Sub EffacerRappelerSupprimerUnPoint()
        Dim F As QuatreVues = Ouvrir()
        Dim Etats As New List(Of String)
        Sur(Sub()
                Géométrie.Add(P(10, 10, 0))
                Géométrie.Add(P(30, 10, 0))
                ' PerformSelect on the menu raises its Select event, as opening it would, before
                ' each of its items is clicked.
                F.MnuAffichage.PerformSelect()
                F.MnuAffichageEffacer.PerformClick()
                ClicVue(F.VueD, 10, 10, 0)
                Etats.Add(String.Join(" ", Géométrie.Cast(Of Point3D).Select(Function(q) q.Visible)))
                F.MnuAffichage.PerformSelect()
                F.MnuAffichageRappeler.PerformClick()
                ClicVue(F.VueD, 10, 10, 0)
                Etats.Add(String.Join(" ", Géométrie.Cast(Of Point3D).Select(Function(q) q.Visible)))
                F.MnuAffichage.PerformSelect()
                F.MnuAffichageEffacer.PerformClick()
                ClicVue(F.VueD, 30, 10, 0)
                F.MnuAffichage.PerformSelect()
                ' The point at (30, 10) is hidden by Effacer just before, and Supprimer still
                ' takes it by a click there, leaving only the point at X 10.
                F.MnuAffichageSupprimer.PerformClick()
                ClicVue(F.VueD, 30, 10, 0)
                Etats.Add(String.Join(" ", Géométrie.Cast(Of Point3D).Select(Function(q) q.X)))
            End Sub)
        Assert.Equal({"False True", "True True", "10"}, Etats)
    End Sub

    <Fact>
    Public Sub EspaceAutomatiqueEncadreLesElements()
        Dim F As QuatreVues = Ouvrir()
        Dim Bornes As New List(Of Double)
        Sur(Sub()
                Géométrie.Add(P(-10, 0, 5))
                Géométrie.Add(P(100, 50, 20))
                ' Avant keeps Espace as it was before Automatique, and it is put back afterwards
                ' so later tests start from it.
                Dim Avant As StructureEspace = Espace
                F.MnuAffichageAutomatique.PerformClick()
                Bornes.AddRange({Espace.Xmini, Espace.Xmaxi, Espace.Ymaxi, Espace.Zmini})
                Espace = Avant
            End Sub)
        ' The points span X -10 to 100, Y up to 50 and Z from 5; each bound moves a tenth of its
        ' own value outward: -11, 110, 55 and 4.5.
        Assert.Equal({-11, 110, 55, 4.5}, Bornes.Select(Function(b) Math.Round(b, 6)))
    End Sub

    <Fact>
    Public Sub TranslationPuisCopieDéplacée()
        Dim F As QuatreVues = Ouvrir()
        Dim Points As New List(Of Point3D)
        Sur(Sub()
                Géométrie.Add(P(0, 0, 0))
                Géométrie.Add(P(10, 5, 0))
                Géométrie.Add(P(30, 30, 0))
                Copie = True
                F.MnuDep.PerformSelect()
                F.MnuDepTranslation.PerformClick()
                ' The first two clicks give the translation from (0, 0, 0) to (10, 5, 0), and the
                ' third picks (30, 30, 0) to move.
                ClicVue(F.VueD, 0, 0, 0)
                ClicVue(F.VueD, 10, 5, 0)
                ClicVue(F.VueD, 30, 30, 0)
                Points = Éléments(Of Point3D)()
            End Sub)
        ' Copie keeps the original point, so a fourth appears at (30 + 10, 30 + 5) = (40, 35).
        Assert.Equal(4, Points.Count)
        Assert.Equal(40, Points(3).X, 6)
        Assert.Equal(35, Points(3).Y, 6)
    End Sub

    <Fact>
    Public Sub UneSuiteDeDeuxDéplacementsLesAppliqueLUnPuisLAutre()
        Dim F As QuatreVues = Ouvrir()
        Dim Attendu, Obtenu As Coordonnées
        Sur(Sub()
                ' A new collection is set first, so only the two moves made here are in
                ' Déplacements.
                Déplacements = New Collection
                Géométrie.Add(P(0, 0, 0))
                Géométrie.Add(P(10, 5, 0))
                Géométrie.Add(P(20, 0, 0))
                F.MnuDep.PerformSelect()
                F.MnuDepTranslation.PerformClick()
                ClicVue(F.VueD, 0, 0, 0)
                ClicVue(F.VueD, 10, 5, 0)
                F.MnuDep.PerformSelect()
                F.MnuDepHomothétie.PerformClick()
                Répondre(Valeur(2))
                ClicVue(F.VueD, 20, 0, 0)
                Dim M As New Coordonnées(3, 4, 5)
                ' For Each goes through the Collection in the order items were added, so the
                ' translation is applied first and the homothety after it.
                For Each D As Déplacement In Déplacements
                    M = Déplace(M, D.Matrice, D.Vecteur)
                Next
                Attendu = M
                F.MnuDep.PerformSelect()
                Répondre(Sub(d As Form)
                             Dim S As SuiteDéplacements = d
                             ' Both rows of the list are selected before Button1 is clicked, and
                             ' the resulting Suite must move (3, 4, 5) to where the two moves did.
                             S.ListBox1.SetSelected(0, True)
                             S.ListBox1.SetSelected(1, True)
                             S.Button1.PerformClick()
                         End Sub)
                F.MnuDepSuite.PerformClick()
                Obtenu = Déplace(New Coordonnées(3, 4, 5), Déplacement1.Matrice, Déplacement1.Vecteur)
            End Sub)
        Assert.Equal("Suite", Déplacement1.Typ)
        Assert.Equal(Attendu.X, Obtenu.X, 6)
        Assert.Equal(Attendu.Y, Obtenu.Y, 6)
        Assert.Equal(Attendu.Z, Obtenu.Z, 6)
    End Sub

    <Fact>
    Public Sub LInverseDUneHomothétieDeRapportUnLaisseLesPointsEnPlace()
        Dim F As QuatreVues = Ouvrir()
        Dim Obtenu As Coordonnées
        Sur(Sub()
                Déplacements = New Collection
                Géométrie.Add(P(20, 0, 0))
                F.MnuDep.PerformSelect()
                F.MnuDepHomothétie.PerformClick()
                ' A homothety of ratio 1 leaves every point in place, so its inverse must too.
                Répondre(Valeur(1))
                ClicVue(F.VueD, 20, 0, 0)
                F.MnuDep.PerformSelect()
                F.MnuDepInverse.PerformClick()
                Obtenu = Déplace(New Coordonnées(3, 4, 5), Déplacement1.Matrice, Déplacement1.Vecteur)
            End Sub)
        ' The inverse is kept as a second move beside the homothety.
        Assert.Equal(2, Déplacements.Count)
        Assert.Equal(3, Obtenu.X, 6)
        Assert.Equal(4, Obtenu.Y, 6)
        Assert.Equal(5, Obtenu.Z, 6)
    End Sub

    <Fact>
    Public Sub ModifierLOrigineDUneDroiteParValeurs()
        Dim F As QuatreVues = Ouvrir()
        Dim L As Droite
        Sur(Sub()
                Géométrie.Add(Ligne(0, 0, 0, 40, 0, 0))
                F.MnuEditer.PerformClick()
                ' This click on the line at (20, 0, 0) picks the line to edit.
                ClicVue(F.VueD, 20, 0, 0)
                F.Shift = True
                Répondre(Sub(d As Form)
                             Dim E As EditeurPoint = d
                             E.ValX = -5 : E.valY = 6 : E.valZ = 7
                         End Sub)
                ' With Shift held, the click near the origin at (2, 0, 0) opens the point editor,
                ' which puts the origin at (-5, 6, 7); the end at X 40 stays where it was.
                ClicVue(F.VueD, 2, 0, 0)
                ToucheEspace(F, Keys.Enter)
                L = Géométrie(1)
            End Sub)
        Assert.Equal(-5, L.Pt0.X, 6)
        Assert.Equal(7, L.Pt0.Z, 6)
        Assert.Equal(40, L.Pt1.X, 6)
    End Sub

    <Fact>
    Public Sub CopierUnPlanEtUneSurfacePuisLesCollerDansUnAutreProjet()
        Dim F As QuatreVues = Ouvrir()
        Dim Types As New List(Of String)
        Dim Projet As String = Fmère.Racine
        Sur(Sub()
                Dim Pl As New Plan(New Coordonnées(0, 0, 30), New Vecteur(0, 0, 1))
                Pl.Visible = True
                Géométrie.Add(Pl)
                Géométrie.Add(Nappe())
                F.MenuEdit.PerformSelect()
                F.MnuCopier.PerformClick()
                ' After MnuEffacerTousTypes the next two clicks pick the plane at its corner and
                ' the surface at (20, 40, 10), in that order, which the order of names checked at
                ' the end follows.
                F.MnuEffacerTousTypes.PerformClick()
                ClicVue(F.VueD, Coin(Pl))
                ClicVue(F.VueD, 20, 40, 10)
            End Sub)
        ' Racine is switched so the second window opens in another project, and it is set back
        ' before the assertion.
        Fmère.Racine = "Autre projet"
        F = Ouvrir()
        Sur(Sub()
                F.MenuEdit.PerformSelect()
                F.MnuColler.PerformClick()
                Types = Géométrie.Cast(Of Object).Select(Function(o) o.GetType.Name).ToList
            End Sub)
        Fmère.Racine = Projet
        Assert.Equal({"Plan", "Surface"}, Types)
    End Sub

    <Fact>
    Public Sub NouveauDessin2DDepuisLaVueDeFace()
        Dim F As QuatreVues = Ouvrir()
        Dim Matrice(,) As Double = Nothing
        Sur(Sub()
                ' The 3D window is activated so that the new 2D drawing is made from it, and the
                ' click in VueF chooses the front view.
                F.Activate()
                Fmère.MnuFenêtreNouveauDessin2D.PerformClick()
                ClicVue(F.VueF, 0, 0, 0)
                Matrice = Fmère.MdiChildren.OfType(Of Planche).Single.Dessin1.Matrice
            End Sub)
        ' The single new Planche's drawing must take the front view's matrix, compared element by
        ' element.
        Assert.Equal(F.VueF.Matrice, Matrice)
    End Sub
End Class
