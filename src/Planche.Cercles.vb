' Builds lines and circles on the drawing form: the perpendicular bisector of a line, tangent
' lines, circles from a centre and a point, from a centre and a radius, concentric circles,
' circles through three points, circles tangent to two elements or to three lines, and the
' curve-parallel mode. The menu handlers mostly set Mode, a help keyword and a tooltip. The
' construction routines then each take one pick per call, either an entity near the click found
' with Repère or a point read with Defpoint. Picks build up across calls in form-level state:
' Cercle1, Point1 to Point3, Elément1/Elément2 and D1 to D3, tested through Visible or through
' being a plain Object. The pick positions j, k, l, m, n, p and q are kept too, and Sauf gathers
' picked entities to pass back to Repère. On the last input, the new element is added to
' Géométrie, PetitPoucet is called, the state is reset and the form is refreshed.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    '                      M O D U L E   D E     S E L E C T I O N

    '                        M O D U L E      G E O M E T R I Q U E


    'Droites auxiliaires

    'Coordonnées auxiliaires
    Private j As ModuleGéométrie.Coordonnées
    ''' <summary>
    ''' k, m, p and q, like j, hold the positions (Où) at which entities were picked. They are kept
    ''' between calls so the geometry routines receive them alongside those entities.
    ''' </summary>
    Private k As ModuleGéométrie.Coordonnées
    Private m As ModuleGéométrie.Coordonnées
    Private p As ModuleGéométrie.Coordonnées
    Private q As ModuleGéométrie.Coordonnées

    '
    Private Sub DroiteMédiatrice()
        ' Only lines are searched for, so one click on a line gives its perpendicular bisector at
        ' once.
        Dim Entités As String = "Droite"
        'Cette droite reçoit forcément un style continu.
        'Elle peut être contraire d'un élément épais...
        Rep = Repère(Entités, Où, Près, Nothing, Dans)

        ' Entités is checked again after Repère, so a bisector is built only when it still reads
        ' "Droite".
        If Entités = "Droite" Then
            Dim D4 As New ModuleGéométrie.Droite 'Rotation vers 2D-TABLE
            Dim CentreD4 As ModuleGéométrie.Coordonnées

            ' The picked line is moved into drawing-plane coordinates with Dessin1.Matrice, so the
            ' 90° turn below can work on X and Y alone.
            D4 = Monter(Géométrie(Rep), Dessin1.Matrice, Nothing)
            Dim D5 As New ModuleGéométrie.Droite(0, 1)

            CentreD4 = D4.Milieu
            ' The direction (dx, dy) is turned to (dy, -dx) and halved on each side of the
            ' midpoint, so the bisector has the same length as the line. Example: (0,0)-(4,0)
            ' gives Pt0 (2,2) and Pt1 (2,-2).
            D5.Pt0.X = CentreD4.X - (D4.Pt1.Y - D4.Pt0.Y) / 2
            D5.Pt0.Y = CentreD4.Y - (D4.Pt0.X - D4.Pt1.X) / 2
            ' Both ends take the drawing depth, so the bisector stays in the current drawing plane
            ' before being taken back out.
            D5.Pt0.Z = Dessin1.Profondeur
            D5.Pt1.X = CentreD4.X + (D4.Pt1.Y - D4.Pt0.Y) / 2
            D5.Pt1.Y = CentreD4.Y + (D4.Pt0.X - D4.Pt1.X) / 2
            D5.Pt1.Z = Dessin1.Profondeur

            ' Démonter undoes Monter, returning the bisector to model coordinates before it is
            ' stored.
            D5 = Démonter(D5, Dessin1.Matrice, Nothing)

            D5.Visible = True ' Elément réel, pas abstrait
            D5.Couleur = CouleurParDéfaut
            D5.Style = StyleContinu
            D5.Largeur = EpaisseurTraitFin
            Géométrie.Add(D5, , , )
            PetitPoucet()
            ' Leftover picks are cleared so the next click starts a new bisector.
            Point1 = Nothing
            Droite1 = New ModuleGéométrie.Droite(0, 1)
            Refresh()
        End If
    End Sub

    '              Droite tangente par un point

    Private Sub MnuDroiteTangente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDroiteTangente.Click
        Mode = "Droite tangente"
        HelpProvider1.SetHelpKeyword(Me, "Tangente (2D)")
        AfficheInfoBulle("Création de droite tangente:" & vbCr &
                        "Sélectionner les éléments à tangenter")
    End Sub

    '
    Private Sub DroiteTangente(ByVal X As Double, ByVal Y As Double, ByVal Z As Double,
                               ByVal H As Double, ByVal V As Double)
        Dim LeCercle As ModuleGéométrie.Cercle
        Dim Tangente As ModuleGéométrie.Droite
        Dim Entités As String = "Cercle"
        ' Only circles are searched for, and each pick joins Sauf, which is passed to Repère on
        ' later picks.
        Rep = Repère(Entités, Où, Près, Sauf, Dans)
        Sauf.Add(Rep)

        If Entités = "Cercle" Then
            ' Cercle1.Visible serves as the flag that the first circle has been chosen.
            If Cercle1.Visible = False Then 'Le début
                Cercle1 = Géométrie(Rep)
                Voir(Cercle1)
                Cercle1.Visible = True
                ' The first pick position is kept in j and used later, for a tangent from a point
                ' or to a second circle.
                j = Où
                ' Setting "Rien" stops the two-circle branch below from running on the same click
                ' that picked the first circle.
                Entités = "Rien"
            End If
        Else
            ' When no circle was found, the click gives the point the tangent must pass through.
            If Defpoint(X, Y, Z, H, V) Then
                Point1 = New ModuleGéométrie.Point3D(X, Y, Z)
                Point1.Visible = True
                Voir(Point1)
            End If
        End If

        If Cercle1.Visible = True Then
            If Point1.Visible = True Then
                ' The point, the first pick position and the circle go to DrtTangCrcl. A
                ' zero-length result means no tangent was found.
                Tangente = ModuleGéométrie.DrtTangCrcl(Point1.Coor, j, Cercle1, Dessin1)
                If Tangente.Longueur > 0 Then
                    Tangente.Visible = True
                    Tangente.Couleur = CouleurParDéfaut
                    Tangente.Style = StyleContinu
                    Géométrie.Add(Tangente, , , )
                    PetitPoucet()
                Else
                    MsgBox("Tangente impossible", MsgBoxStyle.Exclamation, "ATTENTION")
                    ' On failure, only the selection is cleared. The picks are reset just below
                    ' either way.
                    EntitésSélectionnées = New Collection
                End If
                Cercle1 = Nothing
                Point1 = Nothing
                Sauf = New Collection
                Refresh()
            Else 'Tangente à deux cercles
                ' With no point yet, a second circle pick asks for a line tangent to both circles.
                If Entités = "Cercle" Then
                    LeCercle = Géométrie(Rep)
                    Voir(LeCercle)
                    k = Où
                    ' Both pick positions, j and k, are passed with the two circles.
                    Tangente = ModuleGéométrie.DrtTang2Crcl(j, k, Cercle1, LeCercle, Dessin1)
                    If Tangente.Longueur > 0 Then
                        Tangente.Visible = True
                        Tangente.Couleur = CouleurParDéfaut
                        Tangente.Style = StyleContinu
                        Géométrie.Add(Tangente, , , )
                        PetitPoucet()
                    Else
                        MsgBox("Tangente impossible", MsgBoxStyle.Exclamation, "ATTENTION")
                        EntitésSélectionnées = New Collection
                    End If
                    ' Only the circle and Sauf are reset here. Point1 was never set on this path.
                    Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                    Sauf = New Collection
                    Refresh()
                End If
            End If
        End If
    End Sub

    Private Sub MenuDroite_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDroite.Popup
        ' Each of the construction menus runs MenuInitialise when it opens.
        MenuInitialise()
    End Sub
    '
    Private Sub MenuCercle_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCercle.Popup
        MenuInitialise()
    End Sub
    '
    Private Sub MenuCourbe_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCourbe.Popup
        MenuInitialise()
    End Sub
    '
    Private Sub MenuPoint_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPoint.Popup
        MenuInitialise()
        HelpProvider1.SetHelpKeyword(Me, "Bouton POINT (2D)")
    End Sub

    '              Cercle par le centre et un point du cercle

    Private Sub MnuCercleCentrePoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercleCentrePoint.Click
        ' Only the mode is chosen here. CercleCentrePoint then takes the centre and then a point
        ' on the circle.
        Mode = "Cercle Centre+Point"
        HelpProvider1.SetHelpKeyword(Me, "Centre et point (cercle 2D)")
        AfficheInfoBulle("Création de cercle:" & vbCr &
                    "Centre et point")
    End Sub

    '
    Private Sub CercleCentrePoint(ByVal X As Double, ByVal Y As Double,
                                  ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        ' These loop counters hide the form-level field j inside this routine, so the stored pick
        ' position is not changed.
        Dim i, j As Integer 'Matrice du cercle 2D
        If Defpoint(X, Y, Z, H, V) Then
            ' Cercle1.Visible marks that the centre has already been given, so this click sets the
            ' radius.
            If Cercle1.Visible = True Then 'Second point du cercle centre+point
                For i = 0 To 2
                    For j = 0 To 2
                        ' The circle's orientation is the transpose of the drawing matrix, which
                        ' puts it in the current drawing plane.
                        Cercle1.Matrice(i, j) = Dessin1.Matrice(j, i)
                    Next
                Next
                'Le rayon -------->

                Cercle1.Rayon = ModuleGéométrie.DistPP(New ModuleGéométrie.Coordonnées(X, Y, Z), Cercle1.Centre.Coor)
                ' A radius below 0.001 leaves without resetting, so the centre is kept and the
                ' next click tries again.
                If Cercle1.Rayon < 0.001 Then Exit Sub
                Cercle1.Valider(36)
                Cercle1.Couleur = CouleurParDéfaut
                Géométrie.Add(Cercle1, , , )
                PetitPoucet()
                Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                Refresh()
            Else 'Premier point du cercle centre+point
                Voir(New ModuleGéométrie.Point3D(X, Y, Z))
                ' The centre is stored through Vecteur. The second click measures the radius from
                ' Cercle1.Centre.
                Cercle1.Vecteur = New ModuleGéométrie.Vecteur(X, Y, Z)
                Cercle1.Visible = True
            End If
        End If
    End Sub

    '              Cercle par le centre et un rayon

    Private Sub MnuCercleCentreRayon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercleCentreRayon.Click
        Mode = "Cercle Centre+Rayon"
        HelpProvider1.SetHelpKeyword(Me, "Centre et rayon (cercle 2D)")
        AfficheInfoBulle("Création de cercle:" & vbCr &
                        "Centre et rayon")
    End Sub

    '
    Private Sub CercleCentreRayon(ByVal X As Double, ByVal Y As Double,
        ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim i, j As Integer 'Matrice du cercle 2D

        ' One click gives the centre, and the radius comes from the dialog in the same call.
        If Defpoint(X, Y, Z, H, V) Then
            Voir(New ModuleGéométrie.Point3D(X, Y, Z))
            Cercle1.Vecteur = New ModuleGéométrie.Vecteur(X, Y, Z)
            Cercle1.Visible = True

            For i = 0 To 2
                For j = 0 To 2
                    Cercle1.Matrice(i, j) = Dessin1.Matrice(j, i)
                Next
            Next

            'Le rayon -------->
            Dim EE As New EditeurLongueur
            EE.Aide("Centre et rayon (cercle 2D)")
            EE.Text = "RAYON"
            ' The dialog opens with the last radius used. On OK, the new value is remembered in
            ' Rayon1.
            EE.Nombre = Rayon1
            If EE.ShowDialog() = DialogResult.OK Then
                Cercle1.Rayon = EE.Nombre
                Rayon1 = Cercle1.Rayon
            Else
                ' Cancel clears the selection and leaves without adding a circle.
                EntitésSélectionnées = New Collection
                Refresh()
                EE.Dispose()
                Exit Sub
            End If
            EE.Dispose()

            ' A radius of 0.001 or less, including a negative entry, adds nothing and clears the
            ' selection.
            If Cercle1.Rayon > 0.001 Then
                Cercle1.Valider(36)
                Cercle1.Couleur = CouleurParDéfaut
                Géométrie.Add(Cercle1, , , )
                PetitPoucet()
                Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                Refresh()
            Else
                EntitésSélectionnées = New Collection
                Refresh()
            End If
        End If
    End Sub

    '              Cercle concentrique

    Private Sub MnuCercleConcentrique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercleConcentrique.Click
        Mode = "Cercle Concentrique"
        HelpProvider1.SetHelpKeyword(Me, "Concentrique (cercle 2D)")
        AfficheInfoBulle("Création de cercle:" & vbCr &
                "Concentrique")
    End Sub

    '
    Private Sub CercleConcentrique(ByVal X As Double, ByVal Y As Double, ByVal Z As Double,
                                   ByVal H As Double, ByVal V As Double)
        Dim Entités As String = ""
        ' A circle is searched for only while none is picked yet.
        If Cercle1.Visible = False Then Entités = "Cercle"

        ' Once a circle is held, Entités is empty, so the click goes to the point branch.
        Rep = Repère(Entités, Où, Près, Nothing, Dans)
        'Les points ------->
        If Entités = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            Voir(Cercle1)
        Else
            ' Only the first point is taken. Later clicks do not move it.
            If Point1.Visible = False Then
                If Defpoint(X, Y, Z, H, V) Then
                    Point1 = New ModuleGéométrie.Point3D(X, Y, Z)
                    Point1.Visible = True
                    Voir(Point1)
                End If
            End If
        End If

        If Point1.Visible = True And Cercle1.Visible = True Then
            Dim EE As New EditeurLongueur
            EE.Aide("Concentrique (cercle 2D)")
            EE.Text = "DISTANCE"
            ' The proposed distance is the gap between the circle and the point. For radius 10 and
            ' a point 13 from the centre, it is 3.
            EE.Nombre = Math.Abs(Cercle1.Rayon - ModuleGéométrie.DistPP(Point1.Coor, Cercle1.Centre.Coor))
            If EE.ShowDialog() = DialogResult.OK Then
                ' The offset circle is built at the entered distance, taken as positive. The side
                ' is set by Point1.
                Cercle1 = Cercle1.Parallèle(Math.Abs(EE.Nombre), Point1.Coor, Dessin1)
            Else
                ' Cancel replaces Cercle1 with a fresh circle and clears Point1 and the selection.
                Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                Point1 = Nothing
                EntitésSélectionnées = New Collection
                Refresh()
            End If
            EE.Dispose()

            ' The new circle is added only if its radius exceeds 0.001. Otherwise the picks are
            ' kept.
            If Cercle1.Rayon > 0.001 Then
                Cercle1.Valider(36)
                Cercle1.Couleur = CouleurParDéfaut
                Géométrie.Add(Cercle1, , , )
                PetitPoucet()
                Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                Point1 = Nothing
                Refresh()
            End If
        End If
    End Sub

    '              Cercle par trois points

    Private Sub MnuCercle3Points_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercle3Points.Click
        Mode = "Cercle 3 points"
        HelpProvider1.SetHelpKeyword(Me, "Trois points (cercle 2D)")
        AfficheInfoBulle("Création de cercle:" & vbCr &
            "Définir 3 points")
    End Sub

    '
    Private Sub Cercle3points(ByVal X As Double, ByVal Y As Double,
        ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim i, j As Integer 'Matrice du cercle 2D

        If Defpoint(X, Y, Z, H, V) Then
            ' The three points are filled in order, one per click, each tested through its Visible
            ' flag.
            If Point1.Visible = False Then 'Premier point
                Point1 = New ModuleGéométrie.Point3D(X, Y, Z)
                Point1.Visible = True
                Voir(Point1)
            Else
                If Point2.Visible = False Then 'Deuxième point
                    Point2 = New ModuleGéométrie.Point3D(X, Y, Z)
                    Point2.Visible = True
                    Voir(Point2)
                Else
                    If Point3.Visible = False Then 'Troisième point
                        Point3 = New ModuleGéométrie.Point3D(X, Y, Z)
                        Point1.Visible = True
                        ' The circle is built from the three clicked points.
                        Cercle1 = New ModuleGéométrie.Cercle(Point2, Point3, Point1)
                        ' A radius that is not positive adds nothing and resets nothing, so the
                        ' points picked so far remain.
                        If Cercle1.Rayon > 0 Then
                            For i = 0 To 2
                                For j = 0 To 2
                                    Cercle1.Matrice(i, j) = Dessin1.Matrice(j, i)
                                Next
                            Next
                            Cercle1.Valider(36)
                            Cercle1.Couleur = CouleurParDéfaut 'Une couleur bien visible !
                            ' Unlike the other circles, this one gets an explicit width of 1.
                            Cercle1.Largeur = 1
                            Cercle1.Visible = True
                            Géométrie.Add(Cercle1, , , )
                            PetitPoucet()
                            Cercle1 = New ModuleGéométrie.Cercle(0, 2 * Math.PI)
                            Point1 = Nothing
                            Point2 = Nothing
                            Point3 = Nothing
                            Refresh()
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    '              Cercle tangent à deux éléments
    Private Sub MnuCercleTangent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercleTangent.Click
        Mode = "Cercle tangent"
        HelpProvider1.SetHelpKeyword(Me, "Tangent (cercle 2D)")
        AfficheInfoBulle("Création de cercle tangent:" & vbCr &
            "Sélection des éléments tangents" & vbCr &
            "ou du centre")
    End Sub

    '
    Private Sub CercleTangent2(ByVal X As Double, ByVal Y As Double,
                            ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        ' Lines, circles and both curve kinds can serve as tangent elements.
        Dim Entités As String = "Droite Cercle Courbe de Bézier Courbe MiCô"
        Rep = Repère(Entités, Où, Près, Sauf, Dans)
        Sauf.Add(Rep)

        ' A plain Object in Elément1 means "not yet picked". The first pick goes there and the
        ' second to Elément2.
        If Elément1.GetType.ToString = "System.Object" Then 'Les éléments tangents
            Elément1 = Géométrie(Rep)
            ' l and m keep the two pick positions. Each one later sets the side to which the other
            ' element is offset.
            l = Où
            Voir(Elément1)
        Else
            Elément2 = Géométrie(Rep)
            m = Où
            Voir(Elément2)
        End If

        ' When Repère reports "Rien", the click gives Point1 through Defpoint instead.
        If Entités = "Rien" And Defpoint(X, Y, Z, H, V) Then 'Le centre du nouveau cercle
            Point1 = New ModuleGéométrie.Point3D(X, Y, Z)
        End If

        If Elément1.GetType.ToString <> "System.Object" And Elément2.GetType.ToString <> "System.Object" Then

            Dim EE As New EditeurLongueur
            EE.Aide("Tangent (cercle 2D)")
            EE.Text = "RAYON"
            EE.Nombre = Rayon1
            ' The radius must be nonzero. Its absolute value becomes the new default in Rayon1.
            If EE.ShowDialog() = DialogResult.OK And EE.Nombre <> 0 Then
                Rayon1 = Math.Abs(EE.Nombre)
            Else
                ' Cancel or zero restores both sentinels, Sauf and the selection, so the whole
                ' pick starts over.
                Elément1 = New Object
                Elément2 = New Object
                Sauf = New Collection
                EntitésSélectionnées = New Collection
                Refresh()
                Exit Sub
            End If
            EE.Dispose()

            'Création des parallèles à Elément1 et Elément2 à la distance Rayon1 et du bon côté (où)
            'Intersection de ces lignes -----> C'est le centre du cercle cherché
            Dim Lg1 = Elément1.Parallèle(Rayon1, m, Dessin1)
            Dim Lg2 = Elément2.Parallèle(Rayon1, l, Dessin1)
            ' The offsets meet at the centre. In the example that is (2,2), with the midpoint of
            ' the two picks given to Intersection as well.
            Dim CentrePara = Intersection(Lg1, Lg2, Dessin1, Milieu(l, m))

            Dim CercleTg As New ModuleGéométrie.Cercle(0, 2 * Math.PI)
            CercleTg.Vecteur = New ModuleGéométrie.Vecteur(CentrePara.X, CentrePara.Y, CentrePara.Z)
            CercleTg.Rayon = Rayon1
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    CercleTg.Matrice(i, j) = Dessin1.Matrice(j, i)
                Next
            Next
            CercleTg.Couleur = CouleurParDéfaut
            CercleTg.Visible = True
            CercleTg.Valider(36)
            Géométrie.Add(CercleTg, , , )
            PetitPoucet()
            Refresh()
            ' Resetting the sentinels and Sauf readies the command for a new pair of elements.
            Elément1 = New Object : Elément2 = New Object : Sauf = New Collection
        End If
    End Sub

    Private Sub MenuSélectionner_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSélectionner.Popup
        'Mise à jour de l'affichage
        For Each Elt As MenuItem In MenuSélectionner.MenuItems
            Elt.Visible = False
        Next

        ' "All types" is always offered. InStr returns 0 when the name is absent.
        MnuSélectionnerTousTypes.Visible = True
        ' InStr matches substrings, so "Courbe de Bézier" and "Courbe MiCô" both show the
        ' single curves item.
        If InStr(Entités, "Point") > 0 Then MnuSélectionnerPoints.Visible = True
        If InStr(Entités, "Droite") > 0 Then MnuSélectionnerDroites.Visible = True
        If InStr(Entités, "Cercle") > 0 Then MnuSélectionnerCercles.Visible = True
        If InStr(Entités, "Courbe de Bézier") > 0 Then MnuSélectionnerCourbes.Visible = True
        If InStr(Entités, "Courbe MiCô") > 0 Then MnuSélectionnerCourbes.Visible = True
        If InStr(Entités, "Cote") > 0 Then MnuSélectionnerCotes.Visible = True
        If InStr(Entités, "Texte") > 0 Then MnuSélectionnerTextes.Visible = True
        If InStr(Entités, "Zone") > 0 Then MnuSélectionnerZone.Visible = True
        If InStr(Entités, "Symbole") > 0 Then MnuSélectionnerSymbole.Visible = True

        HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")

    End Sub

    '              Cercle tangent à trois droites

    Private Sub MnuCercleTangent3droites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCercleTangent3droites.Click
        ' The fresh lines act as the empty state that Cercle3droites checks through Visible.
        D1 = New ModuleGéométrie.Droite(0, 1)
        D2 = New ModuleGéométrie.Droite(0, 1)
        D3 = New ModuleGéométrie.Droite(0, 1)
        Mode = "Cercle tangent 3 Droites"
        HelpProvider1.SetHelpKeyword(Me, "Trois droites (cercle 2D)")
        AfficheInfoBulle("Création de cercle tangent:" & vbCr &
            "Sélection trois droites")
    End Sub

    '
    Private Sub Cercle3droites(ByRef D1 As ModuleGéométrie.Droite,
        ByRef D2 As ModuleGéométrie.Droite, ByRef Dr3 As ModuleGéométrie.Droite)
        Dim Entités As String = "Droite"
        'Cette droite reçoit forcément un style continu.
        'Elle peut être contraire d'un élément épais...
        Rep = Repère(Entités, Où, Près, Sauf, Dans)
        ' Each picked line joins Sauf, which is passed to Repère on the next pick.
        Sauf.Add(Rep)

        ' The lines are passed ByRef, so each pick is stored in the caller's variables and
        ' survives until the next call.
        If D1.Visible = False Then 'La première droite
            D1 = Géométrie(Rep)
            n = Où
            Voir(D1)
        ElseIf D2.Visible = False Then 'La deuxième droite
            D2 = Géométrie(Rep)
            p = Où
            Voir(D2)
        ElseIf Dr3.Visible = False Then 'La troisième droite
            Dr3 = Géométrie(Rep)
            ' The third line is not shown with Voir, because the circle is built in this same
            ' call.
            q = Où
        End If

        If D1.Visible And D2.Visible And Dr3.Visible Then
            ' Each line goes in with its pick position (n, p, q) to CercleTangent3droites.
            Dim Cercle = ModuleGéométrie.CercleTangent3droites(D1, n, D2, p, Dr3, q, Dessin1)
            Cercle.Visible = True ' Elément réel, pas abstrait
            Géométrie.Add(Cercle, , , )
            PetitPoucet()
            Refresh()
            ' Resetting the three lines and Sauf lets the next click start a new circle.
            D1 = New ModuleGéométrie.Droite(0, 1)
            D2 = New ModuleGéométrie.Droite(0, 1)
            Dr3 = New ModuleGéométrie.Droite(0, 1)
            Sauf = New Collection
        End If
    End Sub

    '                            Courbe parallèle

    Private Sub MnuCourbeParallèle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCourbeParallèle.Click
        ' Only the mode, the help keyword and the prompt are set here. The prompt asks for a curve
        ' and then a point to pass through.
        Mode = "Courbe parallèle"
        HelpProvider1.SetHelpKeyword(Me, "Courbe parallèle (2D)")
        AfficheInfoBulle("Création de courbe parallèle:" & vbCr &
        "Sélectionnner une courbe" & vbCr &
        "et un point de passage")
    End Sub

End Class
