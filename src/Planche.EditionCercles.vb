' Partial Windows Forms form class holding the editing handlers for a 3D line's endpoints, a 2D
' circle and a SyveVik curve, all working on the shared fields Droite1, Cercle1 and CourbeLT1.
' Menu click handlers mostly only set the Mode string, a tooltip and a help keyword. The Editer…
' methods that take X, Y, Z, H, V change geometry only when Defpoint returns True, then set Mode
' back to an editing state. Most changes end the same way: Valider on the edited object, a fresh
' empty EntitésSélectionnées, then Voir. With Shift held, EditerCercle and EditerCourbeMiCô read
' TypEdit and IdEdit right after RepèreDansCercle or RepèreDansCourbeLt to pick the element, open
' a numeric dialog, and clear Shift; without Shift they only switch Mode to a "Down" state.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when Defpoint returns True; otherwise Droite1 and Mode are left as they were. It
    ''' works with EditerExtrémitéDroite: this one sets the start and its parameter to 0, the other
    ''' sets the end and its parameter to 1.
    ''' </summary>
    Private Sub EditerOrigineDroite(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       edition numérique de l origine d'une droite 3D
        If Defpoint(X, Y, Z, H, V) Then
            Point1 = New Point3D(X, Y, Z)
            Droite1.Pt0 = Point1.Coor
            ' The parameter at the origin is reset to 0 whatever it was before, so the origin
            ' again marks the start of the parameter range.
            Droite1.u0 = 0
            ' A new empty collection is assigned before Voir, so the entities selected earlier are
            ' dropped from the selection.
            EntitésSélectionnées = New Collection
            Voir(Droite1)
            Mode = "Editer Droite"
        End If
    End Sub
    Private Sub EditerExtrémitéDroite(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       edition numérique de l extrémité d'une droite 3D
        If Defpoint(X, Y, Z, H, V) Then
            Point1 = New Point3D(X, Y, Z)
            Droite1.Pt1 = Point1.Coor
            ' The end parameter is forced to 1, which pairs with u0 = 0 set in
            ' EditerOrigineDroite.
            Droite1.u1 = 1
            EntitésSélectionnées = New Collection
            Voir(Droite1)
            Mode = "Editer Droite"
        End If
    End Sub
    ''' <summary>
    ''' Both editors are created before the branch and disposed at the end on every path, so each
    ''' Exit Select still reaches the cleanup. If TypEdit is outside 0 to 3, nothing is edited but
    ''' the editors are still disposed.
    ''' </summary>
    Private Sub EditerCercle()
        '       edition d' un cercle 2D
        Dim EdiLongueur As New EditeurLongueur  '   pour la modif du rayon
        Dim EdiAngle As New EditeurAngle        '   pour la modif des angles
        RepèreDansCercle(Cercle1)
        ' Shift picks numeric entry. It is cleared at once so the next call is interactive again
        ' unless Shift is set anew.
        If Shift Then
            '       edition numerique
            Shift = False
            ' TypEdit selects the element: 0 centre, 1 radius, 2 start angle Alpha0, 3 end angle
            ' Alpha1.
            Select Case TypEdit
                Case 0
                    '       centre du cercle: N°0
                    Dim EdiHV As New EditeurHV
                    EdiHV.Aide("Centre (modifier un cercle en 2D)")
                    EdiHV.Text = "Centre"
                    ' The centre is passed through Déplace with the drawing matrix to get the
                    ' horizontal and vertical values the dialog shows.
                    Dim Coor As Coordonnées = Déplace(Cercle1.Centre.Coor, Dessin1.Matrice)
                    EdiHV.PositionHorizontale = Coor.X
                    EdiHV.PositionVerticale = Coor.Y
                    EdiHV.Echelle = Dessin1.EchDessin
                    EdiHV.Matrice = Dessin1.Matrice
                    EdiHV.Profondeur = Dessin1.Profondeur
                    '       affichage et validation
                    If EdiHV.ShowDialog = DialogResult.OK Then
                        ' The entered values are rebuilt with Dessin1.Profondeur as the third
                        ' coordinate. They are passed through Replace with the same matrix before
                        ' becoming the centre.
                        Coor = New Coordonnées(EdiHV.PositionHorizontale, EdiHV.PositionVerticale, Dessin1.Profondeur)
                        Coor = Replace(Coor, Dessin1.Matrice)
                        ' The centre is stored in Cercle1.Vecteur, the same field EditerCentre
                        ' writes.
                        Cercle1.Vecteur = New Vecteur(Coor.X, Coor.Y, Coor.Z)
                    Else
                        ' EdiHV is local to this case, and the cleanup at the end only disposes
                        ' EdiLongueur and EdiAngle. It must therefore be disposed here before
                        ' leaving on Cancel.
                        EdiHV.Dispose()
                        Exit Select
                    End If
                    Cercle1.Valider()
                    EntitésSélectionnées = New Collection
                    Voir(Cercle1)
                    EdiHV.Dispose()
                Case 1
                    '       rayon du cercle: N°1
                    EdiLongueur.Text = "RAYON"
                    EdiLongueur.Aide("Rayon (modifier un cercle en 2D)")
                    EdiLongueur.Nombre = Cercle1.Rayon
                    If EdiLongueur.ShowDialog = DialogResult.OK Then
                        Dim Rayon As Double = EdiLongueur.Nombre
                        ' A radius of zero or less is ignored silently. For example, entering -5
                        ' leaves Rayon, the selection and the display unchanged.
                        If Rayon > 0 Then
                            Cercle1.Rayon = Rayon
                            Cercle1.Valider()
                            EntitésSélectionnées = New Collection
                            Voir(Cercle1)
                        End If
                    Else
                        Exit Select
                    End If
                Case 2
                    EdiAngle.Text = "ORIGINE"
                    EdiAngle.Nombre = Cercle1.Alpha0
                    EdiAngle.Aide("Origine (modifier un cercle en 2D)")
                    ' The angle is taken as entered, with no range check. Cancel leaves the Select
                    ' before Valider, so nothing is redrawn.
                    If EdiAngle.ShowDialog() = DialogResult.OK Then Cercle1.Alpha0 = EdiAngle.Nombre Else Exit Select
                    Cercle1.Valider()
                    EntitésSélectionnées = New Collection
                    Voir(Cercle1)
                Case 3
                    EdiAngle.Text = "EXTREMITE"
                    EdiAngle.Nombre = Cercle1.Alpha1
                    EdiAngle.Aide("Extrémité (modifier un cercle en 2D)")
                    ' Same flow as case 2, applied to the end angle.
                    If EdiAngle.ShowDialog = DialogResult.OK Then Cercle1.Alpha1 = EdiAngle.Nombre Else Exit Select
                    Cercle1.Valider()
                    EntitésSélectionnées = New Collection
                    Voir(Cercle1)
            End Select
        Else
            ' Without Shift nothing is edited here; only Mode changes.
            Mode = "Editer Cercle Down"
        End If
        '       Ménage
        EdiLongueur.Dispose()
        EdiAngle.Dispose()
    End Sub
    ''' <summary>
    ''' Changes only Mode, the tooltip and the help keyword; the circle itself is not touched here.
    ''' </summary>
    Private Sub MnuModifCercleCentre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleCentre.Click
        Mode = "Editer centre"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme nouveau centre")
        HelpProvider1.SetHelpKeyword(Me, "Centre (modifier un cercle en 2D)")
    End Sub
    ''' <summary>
    ''' The picked coordinates become the new centre. Only on success does Mode return to "Editer
    ''' Circle"-style selection ("Editer Cercle") with the matching tooltip; a failed Defpoint
    ''' leaves Mode as it was.
    ''' </summary>
    Private Sub EditerCentre(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       edition du centre du cercle 2D
        If Defpoint(X, Y, Z, H, V) Then
            Cercle1.Vecteur = New Vecteur(X, Y, Z)
            Cercle1.Valider()
            EntitésSélectionnées = New Collection
            Voir(Cercle1)
            Mode = "Editer Cercle"
            AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & vbCr & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, "Editer cercle")
        End If
    End Sub
    ''' <summary>
    ''' Radius edit reached straight from the menu, with no Shift check. It keeps the same rule as
    ''' case 1 of EditerCercle: only a strictly positive value is applied.
    ''' </summary>
    Private Sub MnuMidifCercleRayon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMidifCercleRayon.Click
        '       Modifier le rayon d'un cercle 2D
        AfficheInfoBulle("Modifier le rayon d' un cercle")
        HelpProvider1.SetHelpKeyword(Me, "Rayon (modifier un cercle en 2D)")
        Dim EdiLongueur As New EditeurLongueur
        EdiLongueur.Text = "RAYON"
        EdiLongueur.Aide("Rayon (modifier un cercle en 2D)")
        EdiLongueur.Nombre = Cercle1.Rayon
        If EdiLongueur.ShowDialog = DialogResult.OK Then
            Dim Rayon As Double = EdiLongueur.Nombre
            If Rayon > 0 Then
                Cercle1.Rayon = Rayon
                Cercle1.Valider()
                EntitésSélectionnées = New Collection
                Voir(Cercle1)
            End If
        End If
        ' Disposed on both OK and Cancel, since the dialog is created for each click.
        EdiLongueur.Dispose()
    End Sub
    Private Sub MnuModifCercleOrigine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleOrigine.Click
        ' Like the centre handler, it only prepares Mode; the start angle changes when a point is
        ' supplied.
        Mode = "Editer Origine Cercle"
        AfficheInfoBulle("Définir un point" & vbCr & "comme Origine du cercle")
        HelpProvider1.SetHelpKeyword(Me, "Origine (modifier un cercle en 2D)")
    End Sub
    Private Sub EditerOrigineCercle(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       edition du paramètre u d'un cercle 2D
        If Defpoint(X, Y, Z, H, V) Then
            ' The start angle becomes the angle that Cercle1.AlphaPoint returns for the picked
            ' coordinates.
            Cercle1.Alpha0 = Cercle1.AlphaPoint(New Coordonnées(X, Y, Z))
            Cercle1.Valider()
            EntitésSélectionnées = New Collection
            Voir(Cercle1)
            Mode = "Editer Cercle"
            AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & vbCr & "Shift = valeurs numériques")
            ' The help keyword is the Mode string itself, "Editer Cercle".
            HelpProvider1.SetHelpKeyword(Me, Mode)
        End If
    End Sub
    Private Sub MnuModifCercleExtrémité_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleExtrémité.Click
        Mode = "Editer Extrémité Cercle"
        AfficheInfoBulle("Définir un point" & vbCr & "comme Extrémité du cercle")
        HelpProvider1.SetHelpKeyword(Me, "Extrémité (modifier un cercle en 2D)")
    End Sub
    Private Sub EditerExtrémitéCercle(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       edition de l extrémité d'un cercle 2D
        If Defpoint(X, Y, Z, H, V) Then
            ' Same as EditerOrigineCercle, but the angle returned by AlphaPoint replaces the end
            ' angle Alpha1.
            Cercle1.Alpha1 = Cercle1.AlphaPoint(New Coordonnées(X, Y, Z))
            Cercle1.Valider()
            EntitésSélectionnées = New Collection
            Voir(Cercle1)
            Mode = "Editer Cercle"
            AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & vbCr & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, Mode)
        End If
    End Sub
    ''' <summary>
    ''' Swapping the two angles reverses the direction of travel over the same arc. For example,
    ''' Alpha0 = 0 and Alpha1 = π/2 become Alpha0 = π/2 and Alpha1 = 0. Mode is not changed.
    ''' </summary>
    Private Sub MnuModifCercleSens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleSens.Click
        '       changement du sens de parcours sur un cercle 2D
        '           on permute angle départ et angle arrivée
        Dim Temp As Double = Cercle1.Alpha0
        Cercle1.Alpha0 = Cercle1.Alpha1
        Cercle1.Alpha1 = Temp
        Cercle1.Valider()
        HelpProvider1.SetHelpKeyword(Me, "Inverser le sens (cercle 2D)")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
    Private Sub MnuModifCercleFermé_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleFermé.Click
        '   remplir le cercle
        Cercle1.Alpha0 = 0
        Cercle1.Alpha1 = 2 * Math.PI
        Cercle1.Valider()
        HelpProvider1.SetHelpKeyword(Me, "Fermer (modifier un cercle en 2D)")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
    ''' <summary>
    ''' Turns the arc into the rest of the circle and keeps the direction of travel through s, the
    ''' sign of the old sweep.
    ''' </summary>
    Private Sub MnuModifCercleComplément_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleComplément.Click
        '       changement du secteur de traçage sur un cercle 2D
        '           on échange départ et arrivée en amputant l'etendue la circonference
        Dim s As Integer = Math.Sign(Cercle1.Alpha1 - Cercle1.Alpha0)
        Dim Temp As Double = Cercle1.Alpha0
        Cercle1.Alpha0 = Cercle1.Alpha1
        ' Worked example: Alpha0 = 0 and Alpha1 = π/2 give s = 1. Alpha0 becomes π/2 and Alpha1
        ' becomes 0 + 2π, a sweep of 3π/2. For a full circle 0 to 2π, both angles end at 2π, a
        ' sweep of zero. If Alpha0 = Alpha1, s = 0 and the angles stay equal.
        Cercle1.Alpha1 = Temp + 2 * Math.PI * s
        Cercle1.Valider()
        HelpProvider1.SetHelpKeyword(Me, "Complément (modifier un cercle en 2D)")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
    Private Sub MnuModifCercleCouleur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCercleCouleur.Click
        '       changement de  couleur sur un cercle 2D
        ColorDialog1.Color = Cercle1.Couleur
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' If the chosen colour equals the background colour CouleurPapier, a warning is shown
            ' and the handler leaves with the circle unchanged.
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & vbCr & "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
                Exit Sub
            End If
            Cercle1.Couleur = ColorDialog1.Color
            ' The Géométrie entry at Iédit is removed. Cercle1 is then re-added with Iédit as the
            ' Before argument of Collection.Add, so it takes the place of the old entry.
            Géométrie.Remove(Iédit)
            Géométrie.Add(Cercle1, , Iédit)
            PetitPoucet()       '   pour réactualiser l'affichage
            ' Returns to generic selection mode with the selection context menu, ending the edit
            ' of this circle.
            Mode = "Editer"
            ContextMenu = MenuSélectionner
            HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
            AfficheInfoBulle("EDITER: Sélectionner" & vbCr & "Une droite, un cercle, une courbe," & vbCr & "une cote, ou un texte")
            ' Cercle1 is reset to a fresh full circle after it has been stored in Géométrie, so
            ' later circle edits start from a new object.
            Cercle1 = New Cercle(0, 2 * Math.PI)
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' The element is found by RepèreDansCourbeLt. TypEdit 0 edits the incoming tangent
    ''' Tangentes0(IdEdit), 1 the outgoing tangent Tangentes1(IdEdit), 2 the locus point
    ''' Lieu(IdEdit). Only one dialog E is created, and it is disposed inside the Shift branch.
    ''' </summary>
    Private Sub EditerCourbeMiCô()
        '       modification d' une courbe SyveVik
        '           NB:         mode interactif
        HelpProvider1.SetHelpKeyword(Me, "Editer une courbe SyveVik en 2D")
        RepèreDansCourbeLt(CourbeLT1)
        If Shift Then
            '       edition numerique
            Dim C As Coordonnées    '   coordonnees
            Dim E As New EditeurHV
            Shift = False
            Select Case TypEdit
                Case 0
                    '           tangentes venant
                    C = Déplace(CourbeLT1.Tangentes0(IdEdit), Dessin1.Matrice)
                    E.Aide("Modifier les tangentes d' une courbe en 2D")
                    E.Text = "Tangente --> N°" & IdEdit
                    E.PositionHorizontale = C.X
                    E.PositionVerticale = C.Y
                    E.Echelle = Dessin1.EchDessin
                    E.Matrice = Dessin1.Matrice
                    ' Tangents are edited with depth 0, while locus points in case 2 use
                    ' Dessin1.Profondeur.
                    E.Profondeur = 0
                    '           affichage et validation
                    If E.ShowDialog = DialogResult.OK Then
                        '           remplucer le point saisi dans la collection
                        C = New Coordonnées(E.PositionHorizontale, E.PositionVerticale, 0)
                        C = Replace(C, Dessin1.Matrice)
                        ' Remove followed by Add with IdEdit as the Before argument puts the new
                        ' tangent back at position IdEdit, so the order of the collection is kept.
                        CourbeLT1.Tangentes0.Remove(IdEdit)
                        CourbeLT1.Tangentes0.Add(New Coordonnées(C.X, C.Y, C.Z), , IdEdit)
                        ' IdEdit - 1 > 0 means IdEdit ≥ 2, so the first point, which has no
                        ' predecessor, is skipped. Otherwise the previous point's outgoing tangent
                        ' is turned to the new direction.
                        If IdEdit - 1 > 0 Then
                            '           tangente suivante dans le meme sens que la précéndente
                            Dim U As Double = Math.Sqrt(CourbeLT1.Tangentes0(IdEdit).X ^ 2 + CourbeLT1.Tangentes0(IdEdit).Y ^ 2 + CourbeLT1.Tangentes0(IdEdit).Z ^ 2)
                            Dim V As Double = Math.Sqrt(CourbeLT1.Tangentes1(IdEdit - 1).X ^ 2 + CourbeLT1.Tangentes1(IdEdit - 1).Y ^ 2 + CourbeLT1.Tangentes1(IdEdit - 1).Z ^ 2)
                            ' A zero-length new tangent has no direction, so the neighbour is left
                            ' as it was.
                            If U > 0 Then
                            ' The previous tangent keeps its length V and takes the new direction.
                            ' For example, a new tangent (3, 4, 0) gives U = 5; with V = 10 the
                            ' neighbour becomes (6, 8, 0).
                            C.X = CourbeLT1.Tangentes0(IdEdit).X * V / U
                            C.Y = CourbeLT1.Tangentes0(IdEdit).Y * V / U
                            C.Z = CourbeLT1.Tangentes0(IdEdit).Z * V / U
                            CourbeLT1.Tangentes1.Remove(IdEdit - 1)
                            CourbeLT1.Tangentes1.Add(C, , IdEdit - 1)
                            End If
                        End If
                        '       on valide le nouvel objet
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Me.Refresh()
                        PetitPoucet()   '   pour réactualiser l'affichage à l'identique
                        Voir(CourbeLT1)     '       affichage de la courbe
                    Else
                        Exit Select
                    End If
                Case 1
                    '           tangentes allant
                    C = Déplace(CourbeLT1.Tangentes1(IdEdit), Dessin1.Matrice)
                    E.Aide("Modifier les tangentes d' une courbe en 2D")
                    E.Text = "Tangente <-- N°" & IdEdit
                    E.PositionHorizontale = C.X
                    E.PositionVerticale = C.Y
                    E.Echelle = Dessin1.EchDessin
                    E.Matrice = Dessin1.Matrice
                    E.Profondeur = 0
                    '           affichage et validation
                    If E.ShowDialog = DialogResult.OK Then
                        '           remplucer le point saisi dans la collection
                        C = New Coordonnées(E.PositionHorizontale, E.PositionVerticale, 0)
                        C = Replace(C, Dessin1.Matrice)
                        CourbeLT1.Tangentes1.Remove(IdEdit)
                        CourbeLT1.Tangentes1.Add(New Coordonnées(C.X, C.Y, C.Z), , IdEdit)
                        ' Mirror of case 0. The bound is Tangentes1.Count, so the last point,
                        ' which has no successor, is skipped. Otherwise the next point's incoming
                        ' tangent Tangentes0(IdEdit + 1) takes the new direction and keeps its own
                        ' length.
                        If IdEdit + 1 <= CourbeLT1.Tangentes1.Count Then
                            '           tangente suivante dans le meme sens que la précéndente
                            Dim U As Double = Math.Sqrt(CourbeLT1.Tangentes1(IdEdit).X ^ 2 + CourbeLT1.Tangentes1(IdEdit).Y ^ 2 + CourbeLT1.Tangentes1(IdEdit).Z ^ 2)
                            Dim V As Double = Math.Sqrt(CourbeLT1.Tangentes0(IdEdit + 1).X ^ 2 + CourbeLT1.Tangentes0(IdEdit + 1).Y ^ 2 + CourbeLT1.Tangentes0(IdEdit + 1).Z ^ 2)
                            If U > 0 Then
                            C.X = CourbeLT1.Tangentes1(IdEdit).X * V / U
                            C.Y = CourbeLT1.Tangentes1(IdEdit).Y * V / U
                            C.Z = CourbeLT1.Tangentes1(IdEdit).Z * V / U
                            CourbeLT1.Tangentes0.Remove(IdEdit + 1)
                            CourbeLT1.Tangentes0.Add(C, , IdEdit + 1)
                            End If
                        End If
                        '       on valide le nouvel objet
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Me.Refresh()
                        PetitPoucet()   '   pour réactualiser l'affichage à l'identique
                        Voir(CourbeLT1)     '       affichage de la courbe
                    Else
                        Exit Select
                    End If
                Case 2
                    '           les points du lieu
                    C = Déplace(CourbeLT1.Lieu(IdEdit), Dessin1.Matrice)
                    E.Aide("Modifier un point du lieu sur une courbe en 2D")
                    E.Text = "Point N°" & IdEdit
                    E.PositionHorizontale = C.X
                    E.PositionVerticale = C.Y
                    E.Echelle = Dessin1.EchDessin
                    E.Matrice = Dessin1.Matrice
                    E.Profondeur = Dessin1.Profondeur
                    '           affichage et validation
                    If E.ShowDialog = DialogResult.OK Then
                        '           remplucer le point saisi dans la collection
                        C = New Coordonnées(E.PositionHorizontale, E.PositionVerticale, Dessin1.Profondeur)
                        C = Replace(C, Dessin1.Matrice)
                        CourbeLT1.Lieu.Remove(IdEdit)
                        CourbeLT1.Lieu.Add(New Coordonnées(C.X, C.Y, C.Z), , IdEdit)
                        '       on valide le nouvel objet
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Me.Refresh()
                        PetitPoucet()   '   pour réactualiser l'affichage à l'identique
                        Voir(CourbeLT1)     '       affichage de la courbe
                    End If
            End Select
            '       menage
            E.Dispose()
        Else
            ' Without Shift, only Mode changes and the curve is untouched.
            Mode = "Editer Courbe LT Down"
        End If
    End Sub
    Private Sub MenuModifCourbeMiCô_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuModifCourbeMiCô.Popup
        RepèreDansCourbeLt(CourbeLT1)
        ' The replace entry is shown only when the located element is a locus point (TypEdit = 2),
        ' and it is labelled with that point's number.
        If TypEdit = 2 Then
            MnuModifMiCôChanger.Visible = True
            MnuModifMiCôChanger.Text = "Remplacer le point N°" & IdEdit
        Else
            MnuModifMiCôChanger.Visible = False
        End If
        AfficheInfoBulle("Modifier la courbe SyveVik")
        HelpProvider1.SetHelpKeyword(Me, "Editer une courbe SyveVik en 2D")
    End Sub
    Private Sub MnuModifMiCôChanger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifMiCôChanger.Click
        '       remplacer un point du lieu
        Mode = "Remplacer Point Courbe MiCô"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "Pour remplacer le point N°" & IdEdit)
        HelpProvider1.SetHelpKeyword(Me, "Modifier un point du lieu sur une courbe en 2D")
    End Sub
    ''' <summary>
    ''' A failed Defpoint exits at once.
    ''' </summary>
    Private Sub RemplacerPointCourbeMiCo(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        '       remplacer un point du lieu
        If Defpoint(X, Y, Z, H, V) Then
            Point1 = New Point3D(X, Y, Z)
        Else
            Exit Sub
        End If
        ' An IdEdit beyond the number of locus points exits without changing the curve, though
        ' Point1 has already been set.
        If CourbeLT1.Lieu.Count < IdEdit Then Exit Sub
        ' The locus point is replaced in place at IdEdit; the tangents are not adjusted. Mode then
        ' returns to curve editing.
        CourbeLT1.Lieu.Remove(IdEdit)
        CourbeLT1.Lieu.Add(Point1.Coor, , IdEdit)
        CourbeLT1.Valider()
        EntitésSélectionnées = New Collection
        Voir(CourbeLT1)
        Mode = "Editer Courbe MiCô"
        AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & vbCr & "Shift = valeurs numériques")
        HelpProvider1.SetHelpKeyword(Me, "Modifier un point du lieu sur une courbe en 2D")
    End Sub
End Class
