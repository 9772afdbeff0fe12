Partial Module ModuleGéométrie
#Region "Intersection"
    Public Function IntersectDroiteCercle(ByVal Drt As Droite, ByVal Crcl As Cercle, ByVal Où As Coordonnées) As Coordonnées
        'INTERSECTION DU CERCLE AVEC LA DROITE
        Dim a As Double, b As Double, c As Double, d As Double, e As Double, delta As Double, Sr3 As Double
        Dim A1 As Coordonnées, A2 As Coordonnées
        Dim Vd As Vecteur = New Vecteur(Drt.Pt0, Drt.Pt1)
        A1.Z = Crcl.Centre.Z : A2.Z = Crcl.Centre.Z
        If Vd.X <> 0 Then
            ' The line is written as y = a*x + b, and substituting it into the circle gives c*x^2
            ' + d*x + e = 0. Only X and Y take part, and both results take the centre's Z.
            a = Vd.Y / Vd.X
            b = Drt.Pt0.Y - a * Drt.Pt0.X
            c = 1.0 + a ^ 2
            d = 2 * a * b - (2.0 * Crcl.Centre.X + 2.0 * Crcl.Centre.Y * a)
            e = b ^ 2 + Crcl.Centre.X ^ 2 + Crcl.Centre.Y ^ 2 - (2 * Crcl.Centre.Y * b + Crcl.Rayon ^ 2)
            delta = d ^ 2 - 4 * c * e
            ' When the line misses the circle, both roots collapse to -d/(2c), the point of the
            ' line nearest the centre.
            If delta < 0 Then delta = 0
            A1.X = (-d + Math.Sqrt(delta)) / (2 * c) : A1.Y = a * A1.X + b
            A2.X = (-d - Math.Sqrt(delta)) / (2 * c) : A2.Y = a * A2.X + b
        Else
            ' For a vertical line X is fixed and Y is solved directly. If the line misses or only
            ' touches the circle, both points keep the centre's Y.
            A1.X = Drt.Pt0.X : A2.X = A1.X
            Sr3 = Crcl.Rayon ^ 2 - (A1.X - Crcl.Centre.X) ^ 2
            A1.Y = Crcl.Centre.Y : A2.Y = Crcl.Centre.Y
            If Sr3 > 0 Then
                A1.Y = A1.Y + Math.Sqrt(Sr3)
                A2.Y = A2.Y - Math.Sqrt(Sr3)
            End If
        End If
        ' Of the two roots, the one nearer Où wins, and a tie returns A2.
        If DistPP(Où, A1) < DistPP(Où, A2) Then Return A1 Else Return A2
    End Function
    Public Function Intersect2Cercles(ByVal C1 As Cercle, ByVal C2 As Cercle, ByVal Où As Coordonnées) As Coordonnées
        Dim Res As Coordonnées, Res1 As Coordonnées, Res2 As Coordonnées, Res3 As Coordonnées, Res4 As Coordonnées
        Dim V As Vecteur = New Vecteur(C1.Centre, C2.Centre)    ' Vecteur joignant les 2 centres (dans le plan)
        Dim Vp As Vecteur = New Vecteur()                       ' Vecteur perpendiculaire à V (dans le plan)
        Dim a As Double, h As Double                            ' Distance entre les deux centres et hauteur du triangle
        Res = Où                                               ' Initialisation du point de retour par le point actif
        a = V.Longueur
        ' h is the height onto side a of the triangle whose sides are the centre distance and the
        ' two radii, taken from area = a*h/2. Example: a = 5 with radii 3 and 4 gives area 6 and h
        ' = 2.4.
        h = 2 * Surf3(a, C1.Rayon, C2.Rayon) / a ' "h" est la hauteur du triangle de côtés "a", "Rayon1" et "Rayon2"
        ' Surf3 returns -1 when the circles do not meet, which makes h negative. Clamping it to 0
        ' puts the candidates on the centre axis, where the radius checks below reject them unless
        ' the circles touch.
        If h < 0 Then h = 0
        ' a is still the centre distance, the length of V, so Vp has length h and is V turned a
        ' quarter turn in the XY plane.
        Vp.X = -h * V.Y / a : Vp.Y = h * V.X / a               ' Vp : perpendiculaire à V
        ' With the example above, a becomes sqrt(9 - 5.76) = 1.8, measured from C1.Centre along
        ' the axis joining the centres.
        a = Math.Sqrt(C1.Rayon ^ 2 - h ^ 2)    ' "a" est la longueur du segment entre un point d'intersection et le point sur l'axe des 2 centres situé à "h" de "C1.Centre"
        V.Longueur = a
        ' The foot of the height can lie on either side of C1.Centre, because the square root
        ' above drops the sign of a. So four candidates are built, and only those lying on both
        ' circles are kept.
        Res1.X = C1.Centre.X + V.X + Vp.X : Res1.Y = C1.Centre.Y + V.Y + Vp.Y : Res1.Z = C1.Centre.Z
        Res2.X = C1.Centre.X + V.X - Vp.X : Res2.Y = C1.Centre.Y + V.Y - Vp.Y : Res2.Z = C1.Centre.Z
        Res3.X = C1.Centre.X + Vp.X - V.X : Res3.Y = C1.Centre.Y + Vp.Y - V.Y : Res3.Z = C1.Centre.Z
        Res4.X = C1.Centre.X - (V.X + Vp.X) : Res4.Y = C1.Centre.Y - (V.Y + Vp.Y) : Res4.Z = C1.Centre.Z
        ' Choix du point le plus proche du point actif
        Dim D1 As Double = 10000000, D2 As Double
        D2 = DistPP(Où, Res1)
        If D2 < D1 Then
            ' A candidate counts only if its distances to both centres match the radii within
            ' 0.000001. If no candidate passes, Où is returned unchanged.
            If Math.Abs(DistPP(Res1, C1.Centre.Coor) - C1.Rayon) < 0.000001 And Math.Abs(DistPP(Res1, C2.Centre.Coor) - C2.Rayon) < 0.000001 Then
                D1 = D2
                Res = Res1
            End If
        End If
        D2 = DistPP(Où, Res2)
        If D2 < D1 Then
            If Math.Abs(DistPP(Res2, C1.Centre.Coor) - C1.Rayon) < 0.000001 And Math.Abs(DistPP(Res2, C2.Centre.Coor) - C2.Rayon) < 0.000001 Then
                D1 = D2
                Res = Res2
            End If
        End If
        D2 = DistPP(Où, Res3)
        If D2 < D1 Then
            If Math.Abs(DistPP(Res3, C1.Centre.Coor) - C1.Rayon) < 0.000001 And Math.Abs(DistPP(Res3, C2.Centre.Coor) - C2.Rayon) < 0.000001 Then
                D1 = D2
                Res = Res3
            End If
        End If
        D2 = DistPP(Où, Res4)
        If D2 < D1 Then
            If Math.Abs(DistPP(Res4, C1.Centre.Coor) - C1.Rayon) < 0.000001 And Math.Abs(DistPP(Res4, C2.Centre.Coor) - C2.Rayon) < 0.000001 Then
                D1 = D2
                Res = Res4
            End If
        End If
        Return Res
    End Function
    Public Function Surf3(ByVal A As Double, ByVal B As Double, ByVal C As Double) As Double
        ' Heron's formula. Example: sides 3, 4 and 5 give p = 6 and sqrt(6*3*2*1) = 6.
        Dim p As Double = (A + B + C) / 2, Res As Double = p * (p - A) * (p - B) * (p - C)
        ' A negative product means the three lengths cannot form a triangle, and -1 flags that
        ' case. A zero product, from a flat triangle, returns 0.
        If Res < 0 Then Return -1
        Return Math.Sqrt(Res)
    End Function
    Public Function IntersectDroiteCourbeLT(ByVal Drt As Droite, ByVal Crb As CourbeLT, ByVal Où As Coordonnées) As Coordonnées
        Dim Res As Coordonnées = Où
        ' On construit un plan vertical pour faire couper la droite avec la polaire 2D
        Dim V As Vecteur = New Vecteur(Drt.Pt0, Drt.Pt1)
        Dim Vz As New Vecteur(0, 0, 1)
        ' V x Z is horizontal and perpendicular to the line, so Pvert is the vertical plane
        ' through the line. Cutting the curve with this plane gives the crossing with the line as
        ' seen from above.
        Dim Vp As Vecteur = ProdVect(V, Vz)
        Dim Pvert As New Plan(Drt.Pt0, Vp)
        Dim Cl As Collection = Crb.UPlan(Pvert)
        ' Dist0 starts at 1000000, so crossings farther than that from Où are ignored. With no
        ' crossing, Où itself is returned.
        Dim Dist0 As Double = 1000000, Dist As Double
        For Each kvr As Double In Cl
            Dist = DistPP(Où, Crb(kvr))
            If Dist < Dist0 Then Dist0 = Dist : Res = Crb(kvr)
        Next
        Return Res
    End Function
    Public Function IntersectDroiteBézier(ByVal Drt As Droite, ByVal Bzr As Bézier, ByVal Où As Coordonnées) As Coordonnées
        ' Intersection d'une droite avec une courbe de Bezier (3 points)
        Dim V As Vecteur = New Vecteur(Drt.Pt0, Drt.Pt1)
        Dim Vz As New Vecteur(0, 0, 1)
        Dim Vp As Vecteur = ProdVect(V, Vz)
        Dim Pvert As New Plan(Drt.Pt0, Vp)
        Dim Dist0 As Double = 1000000, Dist As Double
        Dim Res As Coordonnées = Où             ' Initialisation de la solution
        Dim k As Double
        Dim Ldiv As New Collection              ' Collection pour conserver les points d'intersection de tous les "Droite" 
        ' de la Bezier
        '-- Pour chaque division de la Bezier initale, on inspecte si la droite la croise
        Dim Dvide As New Droite(0, 1)
        For h As Integer = 1 To Bzr.NbPoints - 1
            ' On définit Dvide
            Dvide.Pt0 = Bzr(h)
            Dvide.Pt1 = Bzr(h + 1)
            ' Est-ce que la droite "Dvide" croise le vecteur "V" ?
            k = Dvide.UPlan(Pvert)
            ' k > 0  dans (Dvide.u0, Dvide.u1] exclut k = u0 et inclut k = u1
            ' car, en fait, les origines de deux droites .u0 et .Pt0 sont répétées parce qu'on ne veut pas être redondants
            If k > Dvide.u0 And k <= Dvide.u1 Then Ldiv.Add(Dvide(k))
        Next
        ' On examine uniquement le lieu des points d'intersection trouvés dans Ldiv
        If Ldiv.Count > 0 Then
            For Each Cjt As Coordonnées In Ldiv
                Dist = DistPP(Cjt, Où)
                If Dist < Dist0 Then Dist0 = Dist : Res = Cjt
            Next
        End If
        Return Res
    End Function
    Public Function IntersectCercleCourbeLT(ByVal Crcl As Cercle, ByVal Crb As CourbeLT, ByVal Où As Coordonnées) As Coordonnées
        'D'abord toutes les droites polaires
        Dim Res As Coordonnées = Où
        Dim Dist0 As Double = 1000000, Dist As Double, Sol As Coordonnées, U As Double
        Dim D As New Droite(0, 1)
        ' Each segment is intersected as an infinite line. The point is then kept only when its
        ' parameter U lies in [0, 1], that is, between the segment's two points.
        For i As Integer = 1 To Crb.Points.Count - 1
            D.Pt0 = Crb.Points(i) : D.Pt1 = Crb.Points(i + 1)
            Sol = IntersectDroiteCercle(D, Crcl, Où)
            U = D.UPoint(Sol)
            If U >= 0 And U <= 1 And Math.Abs(DistPP(Sol, Crcl.Centre.Coor) - Crcl.Rayon) < 0.001 * Crcl.Rayon Then
                Dist = DistPP(Où, Sol)
                If Dist < Dist0 Then Dist0 = Dist : Res = Sol
            End If
        Next
        Return Res
    End Function
    Public Function Intersect2CourbeLT(ByVal Crb1 As CourbeLT, ByVal Crb2 As CourbeLT, ByVal Où As Coordonnées) As Coordonnées
        'D'abord toutes les droites polaires
        Dim Res As Coordonnées = Où, D1 As New Droite(0, 1), D2 As New Droite(0, 1), C As Coordonnées
        Dim Dist As Double, Dist0 As Double = 1000000
        For i As Integer = 1 To Crb1.Points.Count - 1
            D1.Pt0 = Crb1.Points(i) : D1.Pt1 = Crb1.Points(i + 1)
            For j As Integer = 1 To Crb2.Points.Count - 1
                D2.Pt0 = Crb2.Points(j) : D2.Pt1 = Crb2.Points(j + 1)
                Dist = DistDD(D1, D2, False, C)
                ' Results of 1000000 or more from DistDD are treated as no crossing between the
                ' two segments.
                If Dist < 1000000 Then
                    Dist = DistPP(C, Où)
                    If Dist < Dist0 Then Dist0 = Dist : Res = C
                End If
            Next
        Next
        Return Res
    End Function
    Public Function IntersectCourbeLTBézier(ByVal Crb1 As CourbeLT, ByVal Crb2 As Bézier, ByVal Où As Coordonnées) As Coordonnées
        'D'une polaire et d'une Bezier
        Dim Res As Coordonnées = Où, D1 As New Droite(0, 1), D2 As New Droite(0, 1), C As Coordonnées
        Dim Dist As Double, Dist0 As Double = 1000000
        For i As Integer = 1 To Crb1.Points.Count - 1
            D1.Pt0 = Crb1.Points(i) : D1.Pt1 = Crb1.Points(i + 1)
            ' The segments come from the Bézier's Lieu point list, not from Bzr(h) as in
            ' IntersectDroiteBézier.
            For j As Integer = 1 To Crb2.Lieu.Count - 1
                D2.Pt0 = Crb2.Lieu(j) : D2.Pt1 = Crb2.Lieu(j + 1)
                Dist = DistDD(D1, D2, False, C)
                If Dist < 1000000 Then
                    Dist = DistPP(C, Où)
                    If Dist < Dist0 Then Dist0 = Dist : Res = C
                End If
            Next
        Next
        Return Res
    End Function
    Public Function IntersectCercleBézier(ByVal Crcl As Cercle, ByVal Bzr As Bézier, ByVal où As Coordonnées) As Coordonnées
        'D'abord toutes les droites de Bezier
        Dim Res As Coordonnées = où
        Dim Dist0 As Double = 1000000, Dist As Double, Sol As Coordonnées, U As Double
        Dim D As New Droite(0, 1)
        For j As Integer = 1 To Bzr.Lieu.Count - 1
            D.Pt0 = Bzr.Lieu(j) : D.Pt1 = Bzr.Lieu(j + 1)
            Sol = IntersectDroiteCercle(D, Crcl, où)
            U = D.UPoint(Sol)
            If U >= 0 And U <= 1 And Math.Abs(DistPP(Sol, Crcl.Centre.Coor) - Crcl.Rayon) < 0.001 * Crcl.Rayon Then
                Dist = DistPP(où, Sol)
                If Dist < Dist0 Then Dist0 = Dist : Res = Sol
            End If
        Next
        Return Res
    End Function
#End Region

    Public Function DroitePara(ByVal Drt As Droite, ByVal Pt As Point3D, Optional ByVal Distance As Double = 0) As Droite
        ' Construction d'une droite (ou un segment) parallèle à Drt et passant par Pt si "Distance" = 0
        ' si Distance <> 0 et alors la parallèle est à la distance "Distance" (dans le sens de Coor)
        Dim V As Vecteur, Vd As Droite, CoorO As Coordonnées, CoorE As Coordonnées
        If Distance = 0 Then     ' Par le point
            V = New Vecteur(Drt.Pt0, Pt.Coor)     ' Vecteur origine à point
            Dim W As New Vecteur(Drt.Pt1, Pt.Coor) ' Vecteur extrémité à point
            ' Both ends are shifted by the mean of V and W, which moves the midpoint of Drt onto
            ' Pt and keeps its length. Example: Pt0 (0,0), Pt1 (4,0) and Pt (1,2) give a shift of
            ' (-1,2) and the segment (-1,2)-(3,2).
            CoorO = New Coordonnées(Drt.Pt0.X + (V.X + W.X) / 2, Drt.Pt0.Y + (V.Y + W.Y) / 2, Drt.Pt0.Z + (V.Z + W.Z) / 2)
            CoorE = New Coordonnées(Drt.Pt1.X + (V.X + W.X) / 2, Drt.Pt1.Y + (V.Y + W.Y) / 2, Drt.Pt1.Z + (V.Z + W.Z) / 2)
        Else                    ' à une certaine distance
            ' PDrt is the foot of the perpendicular from Pt, so V is perpendicular to Drt and
            ' points toward Pt's side.
            Dim PDrt As New Point3D(Drt(Drt.UPoint(Pt.Coor))) ' Point réel le plus proche 
            V = New Vecteur(PDrt, Pt)       ' Vecteur de l'origine de la droite vers le point
            V.Longueur = Distance
            CoorO = New Coordonnées(Drt.Pt0.X + V.X, Drt.Pt0.Y + V.Y, Drt.Pt0.Z + V.Z)
            CoorE = New Coordonnées(Drt.Pt1.X + V.X, Drt.Pt1.Y + V.Y, Drt.Pt1.Z + V.Z)
        End If
        Vd = New Droite(0, 1) With {.Pt0 = CoorO, .Pt1 = CoorE}
        Return Vd
    End Function
    Public Function EditerPositionNumériqueSurCercle(ByVal Crcl As Cercle, ByRef Coor As Coordonnées,
                                                     ByVal Feuille As Object) As DialogResult
        Dim R As DialogResult = DialogResult.Cancel
        Dim alpha As Double = Crcl(Coor)
        Dim CrClTmp As New Cercle(Crcl.Alpha0, alpha)
        With CrClTmp
            .Matrice = Crcl.Matrice
            .Vecteur = Crcl.Vecteur
            .Rayon = Crcl.Rayon
            .Visible = True
            .Valider(36)
        End With
        Feuille.Voir(CrClTmp)   ' Apparition de CrClTmp pas joli
        Feuille.Refresh()
        Dim Alpha1 As New EditeurAngle
        Alpha1.Aide("Point pointage (3D)")
        With Alpha1
            .Text = "Position sur le cercle"
            ' The editor shows an unsigned angle measured from Alpha0, and DimAlpha below restores
            ' the side the point was on.
            .Nombre = Math.Abs(alpha - Crcl.Alpha0)
            ' The relabelled cancel button switches to measuring from Alpha1, and only a second
            ' cancel aborts.
            .BoutonAnnuler.Text = "Inverser"
        End With
        ' On fait en sorte que l'entrée soit sur le sens de rotation élément visible de Crcl, soit du côté
        ' où se trouve le point
        Dim DimAlpha As Integer = Math.Sign(alpha - Crcl.Alpha0)
        If Alpha1.ShowDialog() = DialogResult.OK Then
            ' Example: with Alpha0 = 0, a point at alpha = -0.5 and a typed 0.8, the result is
            ' PointAlpha(-0.8).
            Coor = Crcl.PointAlpha(DimAlpha * Alpha1.Nombre + Crcl.Alpha0)
        Else
            CrClTmp = New Cercle(Crcl.Alpha1, alpha)
            With CrClTmp
                .Matrice = Crcl.Matrice
                .Vecteur = Crcl.Vecteur
                .Rayon = Crcl.Rayon
                .Visible = True
                .Valider(36)
            End With
            EntitésSélectionnées.Remove(EntitésSélectionnées.Count)
            Feuille.Voir(CrClTmp)   ' Apparition de CrClTmp pas joli
            Alpha1.BoutonAnnuler.Text = "Annuler"
            Alpha1.Nombre = Math.Abs(alpha - Crcl.Alpha1)
            DimAlpha = Math.Sign(alpha - Crcl.Alpha1)
            If Alpha1.ShowDialog() = DialogResult.OK Then
                Coor = Crcl.PointAlpha(DimAlpha * Alpha1.Nombre + Crcl.Alpha1)
            Else
                ' Retirer le cercle de la liste des éléments visibles 
                EntitésSélectionnées = New Collection
                Feuille.Refresh()
                ' On the second cancel, Coor is left unchanged and Cancel is returned.
                Alpha1.Dispose()
                GoTo fin
            End If
        End If
        Alpha1.Dispose()
        R = DialogResult.OK
fin:
        Return R
    End Function
    Public Function EditerPositionNumériqueSurDroite(ByVal Drt As Droite, ByRef Coor As Coordonnées,
                                                     ByVal Feuille As Object) As DialogResult
        Dim R As DialogResult = DialogResult.Cancel
        Dim Longeur1 As New EditeurLongueur
        Dim Drt0 As Droite
        ' Drt is re-based on its drawn part, so Drt.Longueur below runs from Origine to Extrémité.
        Drt = New Droite(0, 1) With {.Pt0 = Drt.Origine.Coor, .Pt1 = Drt.Extrémité.Coor}
        ' On fait en sorte que l'entrée soit sur le sens de la droite vers "Coor"
        Longeur1.Aide("Point pointage (3D)")
        ' The typed length is measured from whichever end of Drt is nearer to Coor. Cancel
        ' ("Inverser") switches to the other end.
        If DistPP(Coor, Drt.Origine.Coor) < DistPP(Coor, Drt.Extrémité.Coor) Then
            Drt0 = New Droite(0, 1) With {.Pt0 = Drt.Origine.Coor, .Pt1 = Coor}
            Feuille.Voir(Drt0)   ' Apparition de Drt0 pas joli
            With Longeur1
                .Text = "Position du point sur la droite"
                .Nombre = DistPP(Coor, Drt.Origine.Coor)
                .BoutonAnnuler.Text = "Inverser"
            End With
            If Longeur1.ShowDialog() = DialogResult.OK Then
                Dim [Long] As Double = Longeur1.Nombre
                ' Coor moves from Origine toward Extrémité by the typed length. Nothing clamps it,
                ' so a length over Drt.Longueur lands past the far end. Example: Origine (0,0,0),
                ' Extrémité (10,0,0) and a typed 3 give (3,0,0).
                Coor.X = Drt.Origine.X + (Drt.Extrémité.X - Drt.Origine.X) * [Long] / Drt.Longueur
                Coor.Y = Drt.Origine.Y + (Drt.Extrémité.Y - Drt.Origine.Y) * [Long] / Drt.Longueur
                Coor.Z = Drt.Origine.Z + (Drt.Extrémité.Z - Drt.Origine.Z) * [Long] / Drt.Longueur
            Else
                Drt0 = New Droite(0, 1) With {.Pt0 = Drt.Extrémité.Coor, .Pt1 = Coor}
                EntitésSélectionnées.Remove(EntitésSélectionnées.Count())
                Feuille.Voir(Drt0)   ' Apparition de Drt0 pas joli
                Longeur1.BoutonAnnuler.Text = "Annuler"
                Longeur1.Nombre = DistPP(Coor, Drt.Extrémité.Coor)
                If Longeur1.ShowDialog() = DialogResult.OK Then
                    Dim [Long] As Double = Longeur1.Nombre
                    ' This measures back from Extrémité, so the same line with a typed 3 gives
                    ' (7,0,0).
                    Coor.X = Drt.Extrémité.X + (Drt.Origine.X - Drt.Extrémité.X) * [Long] / Drt.Longueur
                    Coor.Y = Drt.Extrémité.Y + (Drt.Origine.Y - Drt.Extrémité.Y) * [Long] / Drt.Longueur
                    Coor.Z = Drt.Extrémité.Z + (Drt.Origine.Z - Drt.Extrémité.Z) * [Long] / Drt.Longueur
                Else
                    EntitésSélectionnées.Remove(EntitésSélectionnées.Count())
                    Feuille.Refresh() : Longeur1.Dispose() : GoTo fin
                End If
            End If
        Else
            Dim DrtTmp As Droite = New Droite(0, 1) With {.Pt0 = Drt.Extrémité.Coor, .Pt1 = Coor}
            Feuille.Voir(DrtTmp)   ' Apparition de DrtTmp pas joli
            With Longeur1
                .Text = "Position du point sur la droite"
                .Nombre = DistPP(Coor, Drt.Extrémité.Coor)
                .BoutonAnnuler.Text = "Inverser"
            End With
            If Longeur1.ShowDialog() = DialogResult.OK Then
                Dim [Long] As Double = Longeur1.Nombre
                Coor.X = Drt.Extrémité.X + (Drt.Origine.X - Drt.Extrémité.X) * [Long] / Drt.Longueur
                Coor.Y = Drt.Extrémité.Y + (Drt.Origine.Y - Drt.Extrémité.Y) * [Long] / Drt.Longueur
                Coor.Z = Drt.Extrémité.Z + (Drt.Origine.Z - Drt.Extrémité.Z) * [Long] / Drt.Longueur
            Else
                DrtTmp = New Droite(0, 1) With {.Pt0 = Drt.Origine.Coor, .Pt1 = Coor}
                EntitésSélectionnées.Remove(EntitésSélectionnées.Count())
                Feuille.Voir(DrtTmp)   ' Apparition de DrtTmp pas joli
                Longeur1.BoutonAnnuler.Text = "Annuler"
                Longeur1.Nombre = DistPP(Coor, Drt.Origine.Coor)
                If Longeur1.ShowDialog() = DialogResult.OK Then
                    Dim [Long] As Double = Longeur1.Nombre
                    Coor.X = Drt.Origine.X + (Drt.Extrémité.X - Drt.Origine.X) * [Long] / Drt.Longueur
                    Coor.Y = Drt.Origine.Y + (Drt.Extrémité.Y - Drt.Origine.Y) * [Long] / Drt.Longueur
                    Coor.Z = Drt.Origine.Z + (Drt.Extrémité.Z - Drt.Origine.Z) * [Long] / Drt.Longueur
                Else
                    EntitésSélectionnées.Remove(EntitésSélectionnées.Count())
                    Feuille.Refresh() : Longeur1.Dispose() : GoTo fin
                End If
            End If
        End If
        Longeur1.Dispose()
        R = DialogResult.OK
fin:
        Return R
    End Function
End Module
