' Curve editing commands for the drawing form: point sampling of a curve, grid toggling, text
' alignment, trimming ("Limiter"), joining two elements ("Raccorder") and translation mode. The
' menu handlers only set Mode, Entités, the help keyword, a tooltip and the context menu. Limiter
' and Raccorder are then called once per click. Between clicks they keep their progress in form
' fields (picked entities, Point1, Sauf and the saved keys and click locations). When enough has
' been picked, the edited entity replaces the original in Géométrie, and the fields are reset so
' the next click starts a new operation.
Imports System.Math
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    Private Sub LieuDeCourbe()
        '
        ' Sélectionner le lieu des points d'une courbe
        '
        Dim Sélect As String = Entités
        ' Rep is the key of the picked entity in Géométrie. The later tests only match if Sélect
        ' comes back from Repère as a single entity name, because the list copied from Entités
        ' matches none of them.
        Rep = Repère(Sélect, Où, Près, Nothing, Dans)
        If Sélect = "Courbe MiCô" Then
            ' Each branch adds one Point3D to Géométrie per coordinate of the curve. Bézier curves
            ' give their coordinates through Lieu, while MiCô curves and circles give them through
            ' Points.
            CourbeLT1 = Géométrie(Rep)
            Dim P As Coordonnées
            For Each P In CourbeLT1.Points
                Géométrie.Add(New Point3D(P))
            Next
        End If

        If Sélect = "Courbe de Bézier" Then
            Bézier1 = Géométrie(Rep)
            Dim P As Coordonnées
            For Each P In Bézier1.Lieu
                Géométrie.Add(New Point3D(P))
            Next
        End If

        If Sélect = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            Dim P As Coordonnées
            For Each P In Cercle1.Points
                Géométrie.Add(New Point3D(P))
            Next
        End If

        PetitPoucet()
        Refresh()
    End Sub

    Private Sub MnuAffichageCadrillage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageCadrillage.Click
        '
        ' Activer ou désactiver l'affichage du cadrillage
        '
        Dessin1.CadrillageActif = Not Dessin1.CadrillageActif
        ' When the grid is switched off, only the help keyword changes, and the quadrillage
        ' context menu stays in place.
        HelpProvider1.SetHelpKeyword(Me, "Quadrillage")
        If Dessin1.CadrillageActif Then
            AfficheInfoBulle("Cadrillage actif")
            ContextMenu = MenuQuadrillage
        End If
        Refresh()
    End Sub

    Private Sub MnuTexteAlignement_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteAlignement.Select
        '
        ' Choisir l'alignement du texte à écrire
        '
        AfficheInfoBulle("Editer un texte: Alignement")
        HelpProvider1.SetHelpKeyword(Me, "Alignement (Editer un texte)")
        ' The alignment codes are 0 for centred, 1 for left and 2 for right; any other value
        ' leaves the three checks as they were.
        If Alignement = 0 Then
            MnuTexteAlignGauche.Checked = False
            MnuTexteAlignCentré.Checked = True
            MnuTexteAlignDroite.Checked = False
        End If
        If Alignement = 1 Then
            MnuTexteAlignGauche.Checked = True
            MnuTexteAlignCentré.Checked = False
            MnuTexteAlignDroite.Checked = False
        End If
        If Alignement = 2 Then
            MnuTexteAlignGauche.Checked = False
            MnuTexteAlignCentré.Checked = False
            MnuTexteAlignDroite.Checked = True
        End If
    End Sub

    Private Sub MnuTexteAlignGauche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteAlignGauche.Click
        '
        ' Aligner à gauche le texte à écrire
        '
        Alignement = 1
        Texte1.Alignement = Alignement
        ' The selection is emptied before Voir shows Texte1 with its new alignment; the centred
        ' and right handlers do the same.
        EntitésSélectionnées = New Collection
        Voir(Texte1)
        AfficheInfoBulle("Texte aligné à gauche")
    End Sub

    Private Sub MnuTexteAlignCentré_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteAlignCentré.Click
        '
        ' Centrer le texte à écrire
        '
        Alignement = 0
        Texte1.Alignement = Alignement
        EntitésSélectionnées = New Collection
        Voir(Texte1)
        AfficheInfoBulle("Texte centré")
    End Sub

    Private Sub MnuTexteAlignDroite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteAlignDroite.Click
        '
        ' Aligner à droite le texte à écrire
        '
        Alignement = 2
        Texte1.Alignement = Alignement
        EntitésSélectionnées = New Collection
        Voir(Texte1)
        AfficheInfoBulle("Texte aligné à droite")
    End Sub

    ''' <summary>
    ''' t holds the Géométrie key of the entity picked for trimming, and w holds the click location.
    ''' Both must survive until the later click that gives the cut point.
    ''' </summary>
    Dim t As Integer
    Dim w As Coordonnées
    Private Sub MnuModifierLimiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifierLimiter.Click
        Mode = "Limiter"
        HelpProvider1.SetHelpKeyword(Me, "Limiter")
        AfficheInfoBulle("LIMITER: Sélectionner une" & vbCr & _
        "droite, un cercle ou une courbe," & vbCr & _
        " et un point limite")
        ContextMenu = MenuSélectionner
        ' These are the entity kinds a pick may return while trimming.
        Entités = "Droite Cercle Courbe de Bézier Courbe MiCô"
    End Sub

    ''' <summary>
    ''' Limiter needs two clicks, one choosing an entity and one giving the cut point. They must
    ''' come in that order, because the trimming block runs only once Point1 and one entity are both
    ''' visible.
    ''' </summary>
    Private Sub Limiter(ByVal X As Double, ByVal Y As Double, _
    ByVal Zc As Double, ByVal H As Double, ByVal V As Double)

        Dim Sélect As String = Entités
        ' Once an entity has been picked and shown, the next click is read as the cut point, so
        ' entity picking is turned off with "Rien".
        If Droite1.Visible Or Cercle1.Visible Or _
        Bézier1.Visible Or CourbeLT1.Visible Then
            Sélect = "Rien"
        End If

        Rep = Repère(Sélect, Où, Près, Sauf, Dans)
        ' Sauf gathers the keys picked during the current operation and is passed back to Repère
        ' on the next click. It is replaced by a new collection whenever an operation ends.
        Sauf.Add(Rep)
        Select Case Sélect
            Case "Rien"
                '
                ' Sélectionner le point de coupure
                '
                Sauf = New Collection
                ' Point1 is created only when Defpoint accepts the click coordinates.
                If Defpoint(X, Y, Zc, H, V) Then
                    Point1 = New Point3D(X, Y, Zc)
                    Point1.Visible = True
                    Voir(Point1)
                End If
            Case "Droite"
                '
                ' Sélectionner la droite à limiter
                '
                Droite1 = Géométrie(Rep)
                Voir(Droite1)
                t = Rep
                w = Où
            Case "Cercle"
                '
                ' Sélectionner le cercle à limiter
                '
                Cercle1 = Géométrie(Rep)
                Voir(Cercle1)
                t = Rep
                w = Où
            Case "Courbe de Bézier"
                '
                ' Sélectionner la courbe de Bézier à limiter
                '
                Bézier1 = Géométrie(Rep)
                Voir(Bézier1)
                t = Rep
                w = Où
            Case "Courbe MiCô"
                '
                ' Sélectionner la courbe MiCô à limiter
                '
                CourbeLT1 = Géométrie(Rep)
                Voir(CourbeLT1)
                t = Rep
                w = Où
        End Select

        If Point1.Visible Then
            If Droite1.Visible Then
                '
                ' Limiter la droite
                '
                Droite1.limiter(Point1.Coor, w, False)
                Géométrie.Remove(t)
                Géométrie.Add(Droite1)
                PetitPoucet()
                Point1 = Nothing
                ' A new Droite takes Droite1's place, so this form no longer edits the trimmed
                ' line, which now lives only in Géométrie.
                Droite1 = New Droite(0, 1)
                Sauf = New Collection
                Refresh()
            End If

            If Cercle1.Visible Then
                '
                ' Limiter le cercle
                '
                Cercle1.limiter(Point1.Coor, w, False)
                Géométrie.Remove(t)
                Géométrie.Add(Cercle1)
                PetitPoucet()
                Point1 = Nothing
                Cercle1 = New Cercle(0, 2 * PI)
                Sauf = New Collection
                Refresh()
            End If

            If Bézier1.Visible Then
                '
                ' Limiter la courbe de Bézier
                '
                CourbeLT1 = Bézier1.MiCô
                CourbeLT1.Visible = True
                Bézier1 = Nothing
            End If

            If CourbeLT1.Visible Then
                '
                ' Limiter la courbe MiCô
                '
                CourbeLT1.limiter(Point1.Coor, w, False)
                Géométrie.Remove(t)
                Géométrie.Add(CourbeLT1)
                PetitPoucet()
                Point1 = Nothing
                CourbeLT1 = New CourbeLT(New Collection)
                Sauf = New Collection
                Refresh()
            End If
        End If
    End Sub

    Private Sub MnuModifierRaccorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifierRaccorder.Click
        Mode = "Raccorder"
        HelpProvider1.SetHelpKeyword(Me, "Raccorder")
        AfficheInfoBulle("RACCORDER: Sélectionner des" & vbCr & _
        "droites, cercles ou courbes," & vbCr & _
        " à raccorder par un rayon")
        ContextMenu = MenuSélectionner
        Entités = "Droite Cercle Courbe de Bézier Courbe MiCô"
    End Sub

    ''' <summary>
    ''' z and aa are the click locations of the first and second picked element, and ab and ac are
    ''' their keys in Géométrie.
    ''' </summary>
    Dim z As Coordonnées
    Dim aa As Coordonnées
    Dim ab As Integer
    Dim ac As Integer
    Private Sub Raccorder(ByVal X As Double, ByVal Y As Double, _
    ByVal Zc As Double, ByVal H As Double, ByVal V As Double)

        Dim Sélect As String = Entités
        Rep = Repère(Sélect, Où, Près, Sauf, Dans)
        Sauf.Add(Rep)
        ' A bare Object in Elément1 means that nothing has been picked yet. The first pick fills
        ' Elément1, and every later pick overwrites Elément2.
        If Elément1.GetType.ToString = "System.Object" Then
            Elément1 = Géométrie(Rep)
            Me.z = Où
            ab = Rep
            Voir(Elément1)
        Else
            Elément2 = Géométrie(Rep)
            Me.aa = Où
            ac = Rep
            Voir(Elément2)
        End If


        If Sélect = "Rien" And Defpoint(X, Y, Zc, H, V) Then
            '
            ' Sélectionner le point de coupure
            '
            Point1 = New Point3D(X, Y, Zc)
        End If

        ' The radius is asked for only when both elements have been picked. The dialog starts from
        ' the previous Rayon1.
        If Elément1.GetType.ToString <> "System.Object" And _
        Elément2.GetType.ToString <> "System.Object" Then

            Dim E As New EditeurLongueur
            E.Text = "RAYON"
            E.Nombre = Rayon1
            ' If the dialog returns OK with a nonzero value, its absolute value becomes the
            ' radius, so -5 gives 5. A zero value, whether confirmed or not, joins the elements at
            ' a point, and any other cancel drops both picks.
            If E.ShowDialog = DialogResult.OK And E.Nombre <> 0 Then
                Rayon1 = Abs(E.Nombre)
            Else
                If E.Nombre = 0 Then
                    '
                    ' Raccorder par un point
                    '
                    Rayon1 = 0
                    ' The intersection searched for is the one near the midpoint of the two click
                    ' locations.
                    Dim P0 = Intersection(Elément1, Elément2, Dessin1, _
                    Milieu(z, aa))
                    If Elément1.GetType.ToString = "Vallevo.ModuleGéométrie+Bézier" Then _
                    Elément1 = Elément1.MiCô
                    If Elément2.GetType.ToString = _
                    "Vallevo.ModuleGéométrie+Bézier" Then Elément2 = Elément2.MiCô
                    ' Each element is trimmed at the shared point, with its own click location as
                    ' the second argument. Remove followed by Add with the same key as Before puts
                    ' it back at its old position in Géométrie.
                    Elément1.limiter(P0, z, False)
                    Géométrie.Remove(Me.ab)
                    Géométrie.Add(Elément1, , Me.ab)
                    Elément2.limiter(P0, aa, False)
                    Géométrie.Remove(Me.ac)
                    Géométrie.Add(Elément2, , Me.ac)
                    PetitPoucet()
                    Refresh()
                    ' Setting both elements back to bare Objects makes the next click start a new
                    ' pair.
                    Elément1 = New Object
                    Elément2 = New Object
                    Sauf = New Collection
                    E.Dispose()
                    Exit Sub
                Else
                    '
                    ' Abandon
                    '
                    Elément1 = New Object
                    Elément2 = New Object
                    Sauf = New Collection
                    EntitésSélectionnées = New Collection
                    Refresh()
                    E.Dispose()
                    Exit Sub
                End If
            End If
            E.Dispose()
            '
            ' Raccorder par un arc de cercle
            '

            Dim E1 As Object = Elément1.Parallèle(Rayon1, aa, Dessin1)
            Dim E2 As Object = Elément2.Parallèle(Rayon1, z, Dessin1)
            Dim P = Intersection(E1, E2, Dessin1, Milieu(z, aa))
            Dim F As New Cercle(0, 2 * PI)
            F.Vecteur = New Vecteur(P.X, P.Y, P.Z)
            F.Rayon = Rayon1
            ' F's matrix is set from the drawing matrix through Inverse, and the circle is given
            ' the default colour.
            Inverse(Dessin1.Matrice, F.Matrice)
            F.Couleur = CouleurParDéfaut
            F.Visible = True

            ' The tangent points are the projections of the centre onto each element. F applied to
            ' each point gives the angle that becomes the arc bounds.
            Dim P1 As Coordonnées = Elément1.ProjPoint(P)
            Dim a0 = F(P1)
            Dim P2 As Coordonnées = Elément2.ProjPoint(P)
            Dim a1 = F(P2)
            ' The angles are ordered and the shorter arc is taken. For example, a0 = 0.5 and a1 =
            ' 6.0 differ by more than PI, so a1 becomes about -0.28 and the arc passes through
            ' angle 0.
            If a0 > a1 Then
                Dim Temp = a0
                a0 = a1
                a1 = Temp
            End If
            If a1 - a0 > PI Then a1 -= 2 * PI
            F.Alpha0 = a0
            F.Alpha1 = a1
            F.Valider(36)

            If Elément1.GetType.ToString = "Vallevo.ModuleGéométrie+Bézier" Then _
            Elément1 = Elément1.MiCô

            If Elément2.GetType.ToString = "Vallevo.ModuleGéométrie+Bézier" Then _
            Elément2 = Elément2.MiCô

            ' Each element is trimmed at its own tangent point, with the other tangent point as
            ' the second argument, and then returned to its old position.
            Elément1.limiter(P1, P2, True)
            Géométrie.Remove(Me.ab)
            Géométrie.Add(Elément1, , Me.ab)
            Elément2.limiter(P2, P1, True)
            Géométrie.Remove(Me.ac)
            Géométrie.Add(Elément2, , Me.ac)

            ' The fillet arc is added after the two trimmed elements.
            Géométrie.Add(F)
            PetitPoucet()
            Refresh()
            Elément1 = New Object
            Elément2 = New Object
            Sauf = New Collection
        End If


    End Sub

    ''' <summary>
    ''' Translation mode only sets the mode, prompt and help keyword, and it removes the context
    ''' menu.
    ''' </summary>
    Private Sub MnuDéplacementTranslation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDéplacementTranslation.Click
        Mode = "Déplacement Translation"
        AfficheInfoBulle("Sélectionner le départ et arrivée de la translation")
        HelpProvider1.SetHelpKeyword(Me, "Translation (dessin 2D)")
        ContextMenu = Nothing
    End Sub


End Class
