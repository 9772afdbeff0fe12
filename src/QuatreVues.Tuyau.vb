' Builds a tube surface around one picked line, circle, MiCô curve or Bézier curve. Tuyau gets the
' entity through Repère, asks for a diameter in an EditeurLongueur dialog, then places
' cross-section circles of radius Rayon1 along the path. Each circle is positioned by its Vecteur
' and oriented by a 3×3 Matrice filled from a local frame. The circles go into
' Surface1.Génératrices in path order, then the surface is validated and appended to Géométrie.
' Finally the shared slot for the picked entity and Surface1 are replaced by empty objects, so
' later commands start fresh.
Option Strict Off
Option Explicit On
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rayon1 keeps its value after the call, so the next tube starts from the last diameter
    ''' entered.
    ''' </summary>
    Private Sub Tuyau()
        Dim ED As New EditeurLongueur
        Dim E As Vecteur
        Dim C As Cercle, P As Cercle, X1 As Coordonnées
        Dim V2 As Vecteur, V3 As Vecteur
        Dim V, V1 As Vecteur, N As Integer, PtA, PtB As Point3D
        ' Choix goes in as the list of accepted entity kinds and is then compared with a single
        ' kind name or "Rien", so Repère is expected to overwrite it with what was picked.
        Dim Choix As String = "Droite Cercle Courbe MiCô Courbe de Bézier"
        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        ' Nothing picked: only the dialog needs releasing, since no cursor change or selection has
        ' happened yet.
        If Choix = "Rien" Then ED.Dispose() : Exit Sub
        Voir(Géométrie(Rep))
        With ED
            .Text = "DIAMETRE"
            ' The dialog edits a diameter while the code stores a radius: with Rayon1 = 5 it shows
            ' 10, and entering 12 sets Rayon1 to 6.
            .Nombre = Rayon1 * 2
            .Aide("Tuyau")
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Rayon1 = .Nombre / 2
                Me.Refresh()
                ' The wait cursor stays on through the whole sweep and is reset only after the
                ' Select Case.
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            Else
                ' On cancel the current selection is dropped before leaving, so nothing stays
                ' highlighted.
                EntitésSélectionnées = New Collection
                Me.Refresh()
                ED.Dispose()
                Exit Sub
            End If
        End With
        Select Case Choix
            Case "Droite"
                Droite1 = Géométrie(Rep)
                ' The two end sections are built by the Cercle constructor from the line and each
                ' end point, so this case needs no frame of its own.
                P = New Cercle(Droite1, New Point3D(Droite1.Pt0), Rayon1)
                Surface1 = New Surface(New Collection)
                Surface1.Génératrices.Add(P)
                P = New Cercle(Droite1, New Point3D(Droite1.Pt1), Rayon1)
                Surface1.Génératrices.Add(P)
                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Me.Refresh()
                ' Each branch ends by replacing its shared slot with an empty object so the
                ' consumed entity is not reused.
                Cercle1 = New Cercle(0, 2 * Math.PI)
            Case "Cercle"
                Cercle1 = Géométrie(Rep)
                ' The first section takes its direction from point 1 but its position from
                ' PointAlpha(Alpha0), the arc's start angle.
                X1 = Cercle1.Points.Item(1)
                V1 = New Vecteur(New Point3D(X1), Cercle1.Centre)
                V1.Longueur = 1
                ' E is the third row of the source circle's matrix and is reused unchanged for
                ' every section, so all sections share that row as their first axis.
                E.X = Cercle1.Matrice(2, 0)
                E.Y = Cercle1.Matrice(2, 1)
                E.Z = Cercle1.Matrice(2, 2)
                ' V1 is the unit direction from the point toward the centre. The section's rows
                ' become E, V1 and ProdVect(V1, E).
                V = ProdVect(V1, E)
                C = New Cercle(0, 2 * Math.PI)
                C.Matrice(0, 0) = E.X
                C.Matrice(0, 1) = E.Y
                C.Matrice(0, 2) = E.Z
                C.Matrice(1, 0) = V1.X
                C.Matrice(1, 1) = V1.Y
                C.Matrice(1, 2) = V1.Z
                C.Matrice(2, 0) = V.X
                C.Matrice(2, 1) = V.Y
                C.Matrice(2, 2) = V.Z
                C.Rayon = Rayon1
                X1 = Cercle1.PointAlpha(Cercle1.Alpha0)
                C.Vecteur = New Vecteur(X1.X, X1.Y, X1.Z)
                Surface1 = New Surface(New Collection)
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                ' Interior sections use every other stored point from 3 to Count-2. With 9 points
                ' that gives 3, 5 and 7, plus the two end sections.
                For N = 3 To Cercle1.Points.Count - 2 Step 2
                    C = New Cercle(0, 2 * Math.PI)
                    X1 = Cercle1.Points.Item(N)
                    V1 = New Vecteur(New Point3D(X1), Cercle1.Centre)
                    V1.Longueur = 1
                    V = ProdVect(V1, E)
                    C.Matrice(0, 0) = E.X
                    C.Matrice(0, 1) = E.Y
                    C.Matrice(0, 2) = E.Z
                    C.Matrice(1, 0) = V1.X
                    C.Matrice(1, 1) = V1.Y
                    C.Matrice(1, 2) = V1.Z
                    C.Matrice(2, 0) = V.X
                    C.Matrice(2, 1) = V.Y
                    C.Matrice(2, 2) = V.Z
                    C.Rayon = Rayon1
                    C.Vecteur.X = Cercle1.Points.Item(N).X
                    C.Vecteur.Y = Cercle1.Points.Item(N).Y
                    C.Vecteur.Z = Cercle1.Points.Item(N).Z
                    C.Valider(36)
                    Surface1.Génératrices.Add(C)
                Next N
                C = New Cercle(0, 2 * Math.PI)
                ' The last section takes its direction from the last stored point and its position
                ' from PointAlpha(Alpha1).
                X1 = Cercle1.Points(Cercle1.Points.Count)
                V1 = New Vecteur(New Point3D(X1), Cercle1.Centre)
                V1.Longueur = 1
                V = ProdVect(V1, E)
                C = New Cercle(0, 2 * Math.PI)
                C.Matrice(0, 0) = E.X
                C.Matrice(0, 1) = E.Y
                C.Matrice(0, 2) = E.Z
                C.Matrice(1, 0) = V1.X
                C.Matrice(1, 1) = V1.Y
                C.Matrice(1, 2) = V1.Z
                C.Matrice(2, 0) = V.X
                C.Matrice(2, 1) = V.Y
                C.Matrice(2, 2) = V.Z
                C.Rayon = Rayon1
                X1 = Cercle1.PointAlpha(Cercle1.Alpha1)
                C.Vecteur = New Vecteur(X1.X, X1.Y, X1.Z)
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Me.Refresh()
                Cercle1 = New Cercle(0, 2 * Math.PI)
            Case "Courbe MiCô"
                CourbeLT1 = Géométrie(Rep)
                ' The start direction comes from the first stored start tangent, not from the
                ' points.
                V1 = New Vecteur(CourbeLT1.Tangentes0(1).X, CourbeLT1.Tangentes0(1).Y, CourbeLT1.Tangentes0(1).Z)
                V1.Longueur = 1
                ' Picks a seed axis other than the one holding V1's largest component, so it is
                ' never parallel to V1. For V1 = (0.8, 0.6, 0) the seed is (0, 1, 0). Ties fall to
                ' the Else branch, so (0.6, 0.6, 0.53) gets (1, 0, 0).
                If Math.Abs(V1.X) > Math.Abs(V1.Y) And Math.Abs(V1.X) > Math.Abs(V1.Z) Then
                    V2 = New Vecteur(0, 1, 0)
                ElseIf Math.Abs(V1.Y) > Math.Abs(V1.X) And Math.Abs(V1.Y) > Math.Abs(V1.Z) Then
                    V2 = New Vecteur(0, 0, 1)
                Else
                    V2 = New Vecteur(1, 0, 0)
                End If
                ' V3 and V2 are rebuilt from V1 and the seed, giving the rows V3, V2, V1 with the
                ' direction of travel in the third row.
                V3 = ProdVect(V1, V2)
                V3.Longueur = 1
                V2 = ProdVect(V3, V1)
                C = New Cercle(0, 2 * Math.PI)
                C.Matrice(0, 0) = V3.X
                C.Matrice(0, 1) = V3.Y
                C.Matrice(0, 2) = V3.Z
                C.Matrice(1, 0) = V2.X
                C.Matrice(1, 1) = V2.Y
                C.Matrice(1, 2) = V2.Z
                C.Matrice(2, 0) = V1.X
                C.Matrice(2, 1) = V1.Y
                C.Matrice(2, 2) = V1.Z
                C.Rayon = Rayon1
                ' The first section sits at Lieu(1); later ones sit on Points.
                C.Vecteur.X = CourbeLT1.Lieu(1).X
                C.Vecteur.Y = CourbeLT1.Lieu(1).Y
                C.Vecteur.Z = CourbeLT1.Lieu(1).Z
                Surface1 = New Surface(New Collection)
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                ' Each interior point N uses the chord from point N-1 to point N+1 as its
                ' direction, so the loop must stop one short of each end.
                For N = 2 To CourbeLT1.Points.Count - 1
                    C = New Cercle(0, 2 * Math.PI)
                    PtA = New Point3D(CourbeLT1.Points.Item(N - 1))
                    PtB = New Point3D(CourbeLT1.Points.Item(N + 1))
                    V1 = New Vecteur(PtA, PtB)
                    V1.Longueur = 1
                    ' V2 carries over from the previous section instead of being re-seeded, so
                    ' each frame is derived from its neighbour rather than from a fixed axis.
                    V3 = ProdVect(V1, V2)
                    V3.Longueur = 1
                    V2 = ProdVect(V3, V1)
                    C.Matrice(0, 0) = V3.X
                    C.Matrice(0, 1) = V3.Y
                    C.Matrice(0, 2) = V3.Z
                    C.Matrice(1, 0) = V2.X
                    C.Matrice(1, 1) = V2.Y
                    C.Matrice(1, 2) = V2.Z
                    C.Matrice(2, 0) = V1.X
                    C.Matrice(2, 1) = V1.Y
                    C.Matrice(2, 2) = V1.Z
                    C.Rayon = Rayon1
                    C.Vecteur.X = CourbeLT1.Points(N).X
                    C.Vecteur.Y = CourbeLT1.Points(N).Y
                    C.Vecteur.Z = CourbeLT1.Points(N).Z
                    C.Valider(36)
                    Surface1.Génératrices.Add(C)
                Next N
                C = New Cercle(0, 2 * Math.PI)
                ' The last direction comes from the final entry of Tangentes1, and the section is
                ' placed on the last point.
                V1.X = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).X
                V1.Y = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).Y
                V1.Z = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).Z
                V1.Longueur = 1
                V3 = ProdVect(V1, V2)
                V3.Longueur = 1
                V2 = ProdVect(V3, V1)
                C.Matrice(0, 0) = V3.X
                C.Matrice(0, 1) = V3.Y
                C.Matrice(0, 2) = V3.Z
                C.Matrice(1, 0) = V2.X
                C.Matrice(1, 1) = V2.Y
                C.Matrice(1, 2) = V2.Z
                C.Matrice(2, 0) = V1.X
                C.Matrice(2, 1) = V1.Y
                C.Matrice(2, 2) = V1.Z
                C.Rayon = Rayon1
                C.Vecteur.X = CourbeLT1.Points(CourbeLT1.Points.Count).X
                C.Vecteur.Y = CourbeLT1.Points(CourbeLT1.Points.Count).Y
                C.Vecteur.Z = CourbeLT1.Points(CourbeLT1.Points.Count).Z
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Me.Refresh()
                ' The curve slot is reset to an empty CourbeLT so a later command cannot act on
                ' the curve just consumed.
                CourbeLT1 = New CourbeLT(New Collection)
            Case "Courbe de Bézier"
                Bézier1 = Géométrie(Rep)
                ' The start direction is the first leg of the control net, Réseau(2) minus
                ' Réseau(1). The seed axis is then chosen as in the MiCô case.
                V1.X = Bézier1.Réseau(2).X - Bézier1.Réseau(1).X
                V1.Y = Bézier1.Réseau(2).Y - Bézier1.Réseau(1).Y
                V1.Z = Bézier1.Réseau(2).Z - Bézier1.Réseau(1).Z
                V1.Longueur = 1
                If Math.Abs(V1.X) > Math.Abs(V1.Y) And Math.Abs(V1.X) > Math.Abs(V1.Z) Then
                    V2 = New Vecteur(0, 1, 0)
                ElseIf Math.Abs(V1.Y) > Math.Abs(V1.X) And Math.Abs(V1.Y) > Math.Abs(V1.Z) Then
                    V2 = New Vecteur(0, 0, 1)
                Else
                    V2 = New Vecteur(1, 0, 0)
                End If
                V3 = ProdVect(V1, V2)
                V3.Longueur = 1
                V2 = ProdVect(V3, V1)
                C = New Cercle(0, 2 * Math.PI)
                C.Matrice(0, 0) = V3.X
                C.Matrice(0, 1) = V3.Y
                C.Matrice(0, 2) = V3.Z
                C.Matrice(1, 0) = V2.X
                C.Matrice(1, 1) = V2.Y
                C.Matrice(1, 2) = V2.Z
                C.Matrice(2, 0) = V1.X
                C.Matrice(2, 1) = V1.Y
                C.Matrice(2, 2) = V1.Z
                C.Rayon = Rayon1
                X1 = Bézier1.Réseau(1)
                C.Vecteur = New Vecteur(X1.X, X1.Y, X1.Z)
                Surface1 = New Surface(New Collection)
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                ' Interior sections use every third indexed point from 3 to NbPoints-2. With
                ' NbPoints = 10 that gives 3 and 6. Each uses the chord between its two neighbours
                ' as direction.
                For N = 3 To Bézier1.NbPoints - 2 Step 3
                    C = New Cercle(0, 2 * Math.PI)
                    V1 = New Vecteur(Bézier1(N - 1), Bézier1(N + 1))
                    V1.Longueur = 1
                    V3 = ProdVect(V1, V2)
                    V3.Longueur = 1
                    V2 = ProdVect(V3, V1)
                    C.Matrice(0, 0) = V3.X
                    C.Matrice(0, 1) = V3.Y
                    C.Matrice(0, 2) = V3.Z
                    C.Matrice(1, 0) = V2.X
                    C.Matrice(1, 1) = V2.Y
                    C.Matrice(1, 2) = V2.Z
                    C.Matrice(2, 0) = V1.X
                    C.Matrice(2, 1) = V1.Y
                    C.Matrice(2, 2) = V1.Z
                    C.Rayon = Rayon1
                    C.Vecteur.X = Bézier1(N).X
                    C.Vecteur.Y = Bézier1(N).Y
                    C.Vecteur.Z = Bézier1(N).Z
                    C.Valider(36)
                    Surface1.Génératrices.Add(C)
                Next N
                C = New Cercle(0, 2 * Math.PI)
                ' The end direction is the last leg of the control net, from Réseau(Count-1) to
                ' Réseau(Count).
                V1.X = Bézier1.Réseau(Bézier1.Réseau.Count).X - Bézier1.Réseau(Bézier1.Réseau.Count - 1).X
                V1.Y = Bézier1.Réseau(Bézier1.Réseau.Count).Y - Bézier1.Réseau(Bézier1.Réseau.Count - 1).Y
                V1.Z = Bézier1.Réseau(Bézier1.Réseau.Count).Z - Bézier1.Réseau(Bézier1.Réseau.Count - 1).Z
                V1.Longueur = 1
                V3 = ProdVect(V1, V2)
                V3.Longueur = 1
                V2 = ProdVect(V3, V1)
                C.Matrice(0, 0) = V3.X
                C.Matrice(0, 1) = V3.Y
                C.Matrice(0, 2) = V3.Z
                C.Matrice(1, 0) = V2.X
                C.Matrice(1, 1) = V2.Y
                C.Matrice(1, 2) = V2.Z
                C.Matrice(2, 0) = V1.X
                C.Matrice(2, 1) = V1.Y
                C.Matrice(2, 2) = V1.Z
                C.Rayon = Rayon1
                ' The last section is placed on indexed point NbPoints, while the first one was
                ' placed on Réseau(1).
                X1 = Bézier1(Bézier1.NbPoints)
                C.Vecteur = New Vecteur(X1.X, X1.Y, X1.Z)
                C.Valider(36)
                Surface1.Génératrices.Add(C)
                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Me.Refresh()
                Bézier1 = New Bézier(New Collection)
        End Select
        ' Surface1 has already been added to Géométrie, so it is swapped for an empty surface
        ' before any later command writes to it.
        Surface1 = New Surface(New Collection)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ED.Dispose()
    End Sub

End Class
