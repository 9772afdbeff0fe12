Imports System.Linq

''' <summary>
''' One job of each group of the 3D window, run as its menu sets it and as the views send clicks.
''' </summary>
<Collection("Programme")>
Public Class Espace3DTravauxTests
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
                Clic(F.VueD, 10, 20, 0)
                Clic(F.VueF, 10, 0, 30)
                Répondre(Sub(d As Form)
                             Dim E As EditeurPoint = d
                             E.ValX = 1 : E.valY = 2 : E.valZ = 3
                         End Sub)
                F.MnuCréationPointCoordonnées.PerformClick()
                Points = Éléments(Of Point3D)()
            End Sub)
        Assert.Equal(2, Points.Count)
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
                Clic(F.VueD, 30, 0, 0)
                Clic(F.VueD, 20, 20, 0)
                Droites = Éléments(Of Droite)()
            End Sub)
        Assert.Equal(2, Droites.Count)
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
                Clic(F.VueF, 0, 0, 25)
                Clic(F.VueF, 10, 0, 20)
                Cercles = Éléments(Of Cercle)()
            End Sub)
        Assert.Single(Cercles)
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
                Clic(F.VueD, 0, 0, 0)
                Clic(F.VueD, 20, 10, 0)
                Clic(F.VueD, 40, 0, 0)
                Touche(F, Keys.Enter)
                Géométrie.Add(Ligne(0, -30, 0, 0, -30, 40))
                F.MnuCourbeHélice.PerformClick()
                Répondre(Valeur(10), Valeur(2))
                Clic(F.VueF, 0, -30, 20)
                Clic(F.VueD, 20, 10, 0)
                Courbes = Éléments(Of CourbeLT)()
            End Sub)
        Assert.Equal(2, Courbes.Count)
        Assert.Equal(3, Courbes(0).Lieu.Count)
        Assert.Equal(25, Courbes(1).Lieu.Count)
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
                Clic(F.VueD, 20, 0, 0)
                Clic(F.VueD, 20, 40, 0)
                Touche(F, Keys.Enter)
                ' The curves of a surface are hidden once it is made; another profile is drawn.
                Géométrie.Add(Ligne(-20, 0, 0, -20, 40, 0))
                Géométrie.Add(Ligne(0, 0, 0, 10, 40, 0))
                F.MnuSurfaceRévolution.PerformClick()
                Clic(F.VueD, -20, 30, 0)
                Clic(F.VueD, 5, 20, 0)
                Surfaces = Éléments(Of Surface)()
            End Sub)
        Assert.Equal(2, Surfaces.Count)
        Assert.Equal(2, Surfaces(0).Génératrices.Count)
        Assert.Equal(25, Surfaces(1).Génératrices.Count)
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
                Clic(F.VueD, 0, 0, 10)
                Clic(F.VueD, 40, 0, 10)
                Clic(F.VueD, 0, 40, 10)
                F.MnuPointDansPlan.PerformClick()
                Clic(F.VueD, Coin(Géométrie(4)))
                Clic(F.VueD, 30, 30, 0)
                Plans = Éléments(Of Plan)()
                Points = Éléments(Of Point3D)()
            End Sub)
        Assert.Single(Plans)
        Assert.Equal(10, Plans(0).D * Plans(0).c, 6)
        Assert.Equal(4, Points.Count)
        Assert.Equal(10, Points(3).Z, 6)
    End Sub
End Class
