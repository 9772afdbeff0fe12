Imports System.IO
Imports System.Linq
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' MiCô curves and surfaces in the 3D window, and the clipboard that carries elements between
''' projects.
''' </summary>
<Collection("Programme")>
Public Class Espace3DMiCôTests
    ''' <summary>
    ''' Each target is clicked in VueD and then looked up with Repère. The curve's middle point (20,
    ''' -30, 10) must find the curve at rank 1. The point (40, 40, 0) is the end of Nappe's last
    ''' generating curve, at y = 40, so it must find the surface at rank 2.
    ''' </summary>
    <Fact>
    Public Sub RepèreTrouveUneCourbeEtUneSurfaceMiCôSousLeClic()
        Dim F As QuatreVues = Ouvrir()
        Dim Trouvés As New List(Of String)
        Sur(Sub()
                Géométrie.Add(Courbe(New Coordonnées(0, -30, 0), New Coordonnées(20, -30, 10), New Coordonnées(40, -30, 0)))
                Géométrie.Add(Nappe())
                Dim Où As Coordonnées
                For Each Cible As Coordonnées In {New Coordonnées(20, -30, 10), New Coordonnées(40, 40, 0)}
                    ClicVue(F.VueD, Cible)
                    ' Quoi is set again on each pass because Repère replaces it with the kind it
                    ' found. The assertion expects "Courbe MiCô" and then "Surface MiCô".
                    Dim Quoi As String = "Courbe MiCô Surface MiCô"
                    ' The tolerance is divided by Echelle, the factor by which ClicVue multiplies
                    ' model coordinates to get pixels.
                    Dim Rang As Integer = Repère(Quoi, Où, PréciRep / Echelle)
                    Trouvés.Add(Quoi & " " & Rang)
                Next
            End Sub)
        Assert.Equal({"Courbe MiCô 1", "Surface MiCô 2"}, Trouvés)
    End Sub

    <Fact>
    Public Sub EffacerLesCourbesParEntréeCacheLaCourbeMiCô()
        Dim F As QuatreVues = Ouvrir()
        Dim Visibles As New List(Of Boolean)
        Sur(Sub()
                Géométrie.Add(Courbe(New Coordonnées(0, 0, 0), New Coordonnées(20, 10, 0), New Coordonnées(40, 0, 0)))
                Géométrie.Add(New Point3D(5, 5, 5) With {.Visible = True})
                ' The menu path Affichage > Effacer > Courbes is followed in order, and Enter is
                ' sent to the key handler. Only the curve should hide: the point added after it
                ' must stay visible, so Géométrie order gives {False, True}.
                F.MnuAffichage.PerformSelect()
                F.MnuAffichageEffacer.PerformClick()
                F.MnuEffacerCourbes.PerformClick()
                ToucheEspace(F, Keys.Enter)
                Visibles.AddRange(Géométrie.Cast(Of Object).Select(Function(o) CBool(o.Visible)))
            End Sub)
        Assert.Equal({False, True}, Visibles)
    End Sub

    <Fact>
    Public Sub LePressePapiersRendLesMêmesElements()
        Dim Rendus As New List(Of String)
        Sur(Sub()
                Dim Copie As New CopieAcoller
                Dim Pl As New Plan(New Coordonnées(0, 0, 30), New Vecteur(0, 1, 1))
                Dim Réseaux As New Collection
                For Y As Integer = 0 To 20 Step 10
                    Réseaux.Add(New Collection From {New Coordonnées(0, Y, 0), New Coordonnées(10, Y, 5), New Coordonnées(20, Y, 0)})
                Next
                Dim SB As New SurfaceBézier(Réseaux)
                SB.Valider()
                ' Each assignment to Sélectionné is kept rather than replaced. The loop below
                ' reads seven elements back from Collé, in this order.
                Copie.Sélectionné = New Point3D(1, 2, 3)
                Copie.Sélectionné = Ligne(0, 0, 0, 4, 5, 6)
                Copie.Sélectionné = Pl
                Copie.Sélectionné = Nappe()
                Copie.Sélectionné = SB
                Copie.Sélectionné = Courbe(New Coordonnées(0, 0, 0), New Coordonnées(20, 10, 5), New Coordonnées(40, 0, 0))
                Copie.Sélectionné = New Cercle(Ligne(0, 0, 0, 0, 0, 10), New Point3D(7, 0, 0), 0)
                My.Computer.Clipboard.SetData("CopieAcoller", Copie)
                Dim Collé As CopieAcoller = My.Computer.Clipboard.GetData("CopieAcoller")
                ' On Windows a private clipboard format goes through serialization.
                Dim Flux As New MemoryStream
                Dim Sérialiseur As New BinaryFormatter
                Sérialiseur.Serialize(Flux, Collé)
                Flux.Position = 0
                Collé = Sérialiseur.Deserialize(Flux)
                For I As Integer = 1 To Collé.Taille
                    Rendus.Add(Collé(I).GetType.Name)
                Next
                Rendus.Add(Collé(1).Z)
                Rendus.Add(Collé(2).Pt1.Y)
                ' The plane through (0, 0, 30) with normal (0, 1, 1) is expected to keep D = 30/√2
                ' ≈ 21.213203. Rounding both sides to 6 places makes the text comparison exact.
                Rendus.Add(Math.Round(Collé(3).D, 6))
                ' Nappe builds the same grid each time, so a fresh call gives the expected bound
                ' of the second dimension.
                Rendus.Add(UBound(Collé(4).Trame, 2) = UBound(Nappe().Trame, 2))
                Rendus.Add(Collé(5).Trame(1, 1).Z = SB.Trame(1, 1).Z)
                Rendus.Add(Collé(6).Lieu(2).Z)
                ' The circle is given radius 0 and a point 7 from the z axis, and the pasted copy
                ' is expected to report radius 7.
                Rendus.Add(Collé(7).Rayon)
            End Sub)
        ' Rendus holds strings, so the numbers and booleans added to it are compared as text, such
        ' as 3 as "3" and True as "True".
        Assert.Equal({"Point3D", "Droite", "Plan", "Surface", "SurfaceBézier", "CourbeLT", "Cercle", "3", "5", CStr(Math.Round(30 / Math.Sqrt(2), 6)), "True", "True", "5", "7"}, Rendus)
    End Sub

    <Fact>
    Public Sub UneMoulureLeLongDUneCourbeMiCôPoseSesSectionsSurLesPointsDuLieu()
        Dim F As QuatreVues = Ouvrir()
        Dim Guide As CourbeLT = Courbe(New Coordonnées(0, 0, 0), New Coordonnées(20, 10, 0), New Coordonnées(40, 0, 0),
                                       New Coordonnées(60, 10, 0), New Coordonnées(80, 0, 0))
        Dim Origines As New List(Of Double), Lieu As New List(Of Double)
        Sur(Sub()
                Géométrie.Add(Guide)
                Géométrie.Add(Ligne(0, 0, 0, 0, 0, 10))
                ' The guide is picked first at its middle point (40, 0, 0) in VueD. The profile is
                ' picked next at its midpoint (0, 0, 5) in VueF.
                Outil(F, 4)
                F.MnuSurfaceMoulure.PerformClick()
                ClicVue(F.VueD, 40, 0, 0)
                ClicVue(F.VueF, 0, 0, 5)
                ' Single fails unless exactly one Surface was made. Each section's Pt0, rounded to
                ' 3 places, must match the guide's lieu points one for one and in the same order.
                For Each D As Droite In Éléments(Of Surface)().Single.Génératrices
                    Origines.AddRange({Math.Round(D.Pt0.X, 3), Math.Round(D.Pt0.Y, 3), Math.Round(D.Pt0.Z, 3)})
                Next
            End Sub)
        For Each C As Coordonnées In Guide.Lieu
            Lieu.AddRange({Math.Round(C.X, 3), Math.Round(C.Y, 3), Math.Round(C.Z, 3)})
        Next
        Assert.Equal(Lieu, Origines)
    End Sub

    <Fact>
    Public Sub UneMoulureLeLongDUneCourbeMiCôVersLesXNégatifsGardeLaHauteurDuProfil()
        Dim F As QuatreVues = Ouvrir()
        Dim Guide As CourbeLT = Courbe(New Coordonnées(40, 10, 0), New Coordonnées(20, 10, 0), New Coordonnées(0, 10, 0))
        Dim Sections As New List(Of Double), Attendu As New List(Of Double)
        Sur(Sub()
                Géométrie.Add(Guide)
                ' The profile stands on the guide's first point (40, 10, 0) and rises 10 along z.
                ' The guide runs on y = 10 from x = 40 down to x = 0, so each section is expected
                ' to be this profile shifted in x only.
                Géométrie.Add(Ligne(40, 10, 0, 40, 10, 10))
                Outil(F, 4)
                F.MnuSurfaceMoulure.PerformClick()
                ClicVue(F.VueD, 20, 10, 0)
                ClicVue(F.VueF, 40, 10, 5)
                For Each D As Droite In Éléments(Of Surface)().Single.Génératrices
                    Sections.AddRange({Math.Round(D.Pt0.X, 3), Math.Round(D.Pt0.Y, 3), Math.Round(D.Pt0.Z, 3)})
                    Sections.AddRange({Math.Round(D.Pt1.X, 3), Math.Round(D.Pt1.Y, 3), Math.Round(D.Pt1.Z, 3)})
                Next
            End Sub)
        ' The guide is straight, so each section is the profile moved along it: 10 high above the
        ' point of the lieu.
        For Each C As Coordonnées In Guide.Lieu
            Attendu.AddRange({C.X, C.Y, C.Z, C.X, C.Y, C.Z + 10})
        Next
        Assert.Equal(Attendu, Sections)
    End Sub
End Class
