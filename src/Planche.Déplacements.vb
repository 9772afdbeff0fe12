' These routines record and apply geometric transformations (translation, homothety, affinity,
' symmetry, inverse, rotation) to the entities of a drawing form. A translation is built from two
' picks. While Point2 is not visible, the first pick is copied into it. The next pick draws the
' axis and opens an editor, where the offset can be changed in the plane given by Dessin1.Matrice.
' The result is then appended to Déplacements as the current Déplacement1. Déplacer applies
' Déplacement1 through Transformer to the picked entity, its whole figure or a clicked zone. Form
' fields carry the state between calls: Point1, Point2, Sauf, Mode, Copie and Déplacements.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal


Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    Private Sub DéplacementTranslation(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        ' This is a space-separated list of the kinds Repère may accept. Afterwards the code
        ' compares it with single kind names, so the call is expected to leave in it the kind
        ' actually found, or "Rien".
        Dim TypeEntité As String = "Point Origine Extrémité Centre"

        Rep = Repère(TypeEntité, Où, Près, Sauf, Dans)
        If TypeEntité = "Origine" Or TypeEntité = "Extrémité" Or TypeEntité = "Centre" Then
            Point1 = New Point3D(Où)
        ElseIf TypeEntité = "Point" Then
            Point1 = Géométrie(Rep)
            Point1.Visible = True
            ' The picked index goes into Sauf, which is passed to the next Repère call of this
            ' translation.
            Sauf.Add(Rep)
        ElseIf TypeEntité = "Rien" Then
            ' Nothing was hit, so Defpoint may supply typed coordinates. Only a True result turns
            ' this into a point. Otherwise TypeEntité stays "Rien" and the sub ends without
            ' effect.
            If Defpoint(X, Y, Z, H, V) Then
                TypeEntité = "Point"
                Point1 = New Point3D(X, Y, Z)
                Point1.Visible = True
            End If
        End If

        If TypeEntité = "Point" Or TypeEntité = "Origine" Or TypeEntité = "Extrémité" Or TypeEntité = "Centre" Then
            Voir(Point1)
            ' On the first valid pick, the point is only stored in Point2. On a later pick, Point2
            ' is the start of the translation and Point1 its end.
            If Not Point2.Visible Then
                Point2 = New Point3D(Point1.Coor)
            Else
                ' Tracer de l'axe entre Point1 et Point2
                Droite1 = New Droite(0, 1)
                Droite1.Pt0 = Point2.Coor
                Droite1.Pt1 = Point1.Coor
                Voir(Droite1)
                ' The vector is end minus start. For example, Point2 (1,2,0) and Point1 (4,6,0)
                ' give (3,4,0).
                Déplacement1 = New Déplacement(1, New Coordonnées(0.0, 0.0, 0.0))
                Déplacement1.Vecteur.X = Point1.X - Point2.X
                Déplacement1.Vecteur.Y = Point1.Y - Point2.Y
                Déplacement1.Vecteur.Z = Point1.Z - Point2.Z

                HelpProvider1.SetHelpKeyword(Me, "Translation (dessin 2D)")
                Dim Vecteur3D = New Coordonnées(Déplacement1.Vecteur.X, Déplacement1.Vecteur.Y, Déplacement1.Vecteur.Z)
                ' Déplace with the drawing matrix and a zero vector expresses the offset in the
                ' drawing's own axes. Only its X and Y are offered as horizontal and vertical
                ' values, so any depth component is not editable.
                Vecteur3D = Déplace(Vecteur3D, Dessin1.Matrice, New Vecteur)

                Dim DBoite As New EditeurHV
                With DBoite
                    .Text = "TRANSLATION"
                    .Menu = Nothing
                    .Aide("Translation (dessin 2D)")
                    .PositionHorizontale = Vecteur3D.X
                    .PositionVerticale = Vecteur3D.Y
                    .Echelle = Dessin1.EchDessin
                    .Matrice = Dessin1.Matrice
                    .Profondeur = Dessin1.Profondeur

                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        Vecteur3D = New Coordonnées(.PositionHorizontale, .PositionVerticale, 0)
                        Vecteur3D = Replace(Vecteur3D, Dessin1.Matrice, New Vecteur)
                        Déplacement1.Vecteur.X = Vecteur3D.X
                        Déplacement1.Vecteur.Y = Vecteur3D.Y
                        Déplacement1.Vecteur.Z = Vecteur3D.Z
                        ' The axis end is moved so that the drawn line matches the edited vector
                        ' rather than the second pick.
                        Droite1.Pt1.X = Droite1.Pt0.X + Vecteur3D.X
                        Droite1.Pt1.Y = Droite1.Pt0.Y + Vecteur3D.Y
                        Droite1.Pt1.Z = Droite1.Pt0.Z + Vecteur3D.Z
                        EntitésSélectionnées = New Collection
                        Voir(Droite1)
                        Dessin1.Refresh()
                        .Dispose()
                        ' The number is Count + 1, taken before the Add, so it equals the entry's
                        ' 1-based position in Déplacements.
                        Déplacement1.Nom = "Déplacement N°" & Déplacements.Count + 1 & " (" & "Translation dans " & Dessin1.Titre & ")"
                        Déplacement1.Typ = "Translation"
                        Déplacements.Add(Déplacement1)
                    Else
                        ' Cancelling makes the last recorded transformation current again, which
                        ' discards the one just drawn. With nothing recorded, the unsaved object
                        ' stays in Déplacement1.
                        If Déplacements.Count > 0 Then Déplacement1 = Déplacements.Item(Déplacements.Count)
                        EntitésSélectionnées = New Collection
                        Dessin1.Refresh()
                        .Dispose()
                    End If
                    ' The picks and exclusions are cleared so that the next translation starts
                    ' again from its first pick. Mode and the context menu then switch to
                    ' selecting the element to move.
                    Point1 = Nothing
                    Point2 = Nothing
                    Droite1 = New Droite(0, 1)
                    Sauf = New Collection

                    AfficheInfoBulle("Sélectionner l'élément à translater")
                    Sauf = New Collection
                    Mode = "Déplacer"
                    Me.ContextMenu = MenuSélectionner
                End With
            End If
        End If
    End Sub

    Private Sub Déplacer()
        ' An empty name means no transformation has been recorded or chosen yet, so there is
        ' nothing to apply.
        If Déplacement1.Nom = "" Then
            MsgBox("Pas de déplacement défini", MsgBoxStyle.Information, "ATTENTION")
            Exit Sub
        End If

        Dim TypeEntité As String
        TypeEntité = Entités
        Rep = Repère(TypeEntité, Où, Près, Nothing, Dans)
        If TypeEntité = "Rien" Then
            Dessin1.Refresh()
            ' Zero means no zone was clicked. Only a visible zone, and only when "Zone" is among
            ' the accepted kinds, gets transformed.
            If IZoneCliquée = 0 Then Exit Sub
            If InStr(Entités, "Zone") And Géométrie(IZoneCliquée).Visible = True Then
                TypeEntité = "Zone"
                Rep = IZoneCliquée
                Dim Ent = Géométrie.Item(Rep)
                ' Transformer takes the entity ByRef and may return a different object, for
                ' example a curve in place of a circle. That is why the result is written back
                ' into Géométrie.
                Transformer(Ent, Déplacement1)
                If Copie Then
                    Géométrie.Add(Ent)
                Else
                    ' Remove followed by Add with Before set to the same index puts the entity
                    ' back at its old position, so indices held elsewhere still point to it. In
                    ' copy mode, the result is appended instead.
                    Géométrie.Remove(Rep)
                    Géométrie.Add(Ent, , Rep)
                End If
                PetitPoucet()
                Refresh()
            Else
                Exit Sub
            End If

        Else
            Dim Ent = Géométrie.Item(Rep)
            FigureCourante = LienFigure(Ent)
            If FigureCourante > 0 Then
                ' Every member of the same figure is moved together and tagged with a fresh figure
                ' number from NouvelleFigure. The For bound is evaluated once, so copies appended
                ' during the loop are not visited again.
                Dim Numéro As Integer = NouvelleFigure(Géométrie)
                For I As Integer = 1 To Géométrie.Count
                    Dim Ent3 = Géométrie.Item(I)
                    If LienFigure(Ent3) = Ent.Lien Then
                        Transformer(Ent3, Déplacement1)
                        Ent3.Lien = Numéro
                        If Copie Then
                            Géométrie.Add(Ent3)
                        Else
                            Géométrie.Remove(I)
                            Géométrie.Add(Ent3, , I)
                        End If
                    End If
                Next
            Else
                Transformer(Ent, Déplacement1)
                If Copie Then
                    Géométrie.Add(Ent)
                Else
                    Géométrie.Remove(Rep)
                    Géométrie.Add(Ent, , Rep)
                End If
            End If
            PetitPoucet()
            Refresh()
        End If

    End Sub

    Private Sub Transformer(ByRef Entité As Object, ByVal Transformation As Déplacement)
        ' The branch is chosen by the runtime type name. Entité is ByRef so that a branch can
        ' substitute another object.
        Dim TypeEntité As String = Entité.GetType.ToString
        If TypeEntité = "Vallevo.ModuleGéométrie+Cercle" And Transformation.Typ = "Homothétie" Then

            ' For a homothety, Matrice(0, 0) holds the ratio, which is the same value
            ' DéplacementInverse reads. A ratio of 2 turns a radius of 5 into 10, and the centre
            ' is moved by the full transformation.
            Entité.Rayon = Entité.Rayon * Transformation.Matrice(0, 0)
            Dim NouveauCentre = Déplace(Entité.Centre.Coor, Transformation.Matrice, Transformation.Vecteur)
            Entité.Vecteur = New Vecteur(NouveauCentre.X, NouveauCentre.Y, NouveauCentre.Z)
            Entité.Valider()

        ElseIf TypeEntité = "Vallevo.ModuleGéométrie+Cercle" And Transformation.Typ = "Affinité" Then
            ' An affinity can distort a circle, so the circle is replaced by a curve through its
            ' transformed points, keeping colour, width and style. The shared CourbeLT1 field is
            ' then reset so that the returned curve is not reused.
            CourbeLT1 = New CourbeLT(New Collection)
            For Each Coord In Entité.Points
                Dim Point = CType(Coord, Coordonnées)
                CourbeLT1.Lieu.Add(Déplace(Point, Transformation.Matrice, Transformation.Vecteur))
            Next
            CourbeLT1.Tangenter(Nothing)
            CourbeLT1.Valider()
            CourbeLT1.Visible = True
            CourbeLT1.Couleur = Entité.Couleur
            CourbeLT1.Largeur = Entité.Largeur
            CourbeLT1.Style = Entité.Style
            Entité = CourbeLT1
            CourbeLT1 = New CourbeLT(New Collection)

        ElseIf TypeEntité = "Vallevo.ModuleGéométrie+Zone" Then

            Dim Zn1 As New Collection
            ' Each contour element is taken out of the drawing frame, transformed in model space,
            ' and then put back into the drawing frame.
            For Each Ent In Entité.Contour
                ' Passage à la planche
                Ent = Démonter(Ent, Dessin1.Matrice, New Vecteur)
                ' Déplacement
                Ent = Monter(Ent, Transformation.Matrice, Transformation.Vecteur)
                Zn1.Add(Monter(Ent, Dessin1.Matrice, New Vecteur))
            Next
            Entité.Contour = Zn1

        ElseIf TypeEntité = "Vallevo.ModuleGéométrie+Symbole" Then
            Dim Symbl = CType(Entité, Symbole)
            Dim Coord1 = New Coordonnées(Symbl.Position.X, Symbl.Position.Y, Symbl.Position.Z)
            ' The position goes through the same frame round trip as zone contours: out of the
            ' drawing frame, transformed, and back in.
            Coord1 = Replace(Coord1, Dessin1.Matrice, New Vecteur)
            Coord1 = Déplace(Coord1, Transformation.Matrice, Transformation.Vecteur)
            Coord1 = Déplace(Coord1, Dessin1.Matrice, New Vecteur)
            Entité.Position = New Vecteur(Coord1.X, Coord1.Y, Coord1.Z)

            ' When the main link is set and has more than two items, item 3 (an axis) and item 4
            ' (a coordinate) are transformed too. The copy, removal and re-insertion keep each
            ' item at its original index.
            If Symbl.LienPrincipal(1) And Symbl.LienPrincipal.Count > 2 Then
                Dim LienPr As New Collection
                For Each Elément In Symbl.LienPrincipal
                    LienPr.Add(Elément)
                Next
                ' Calcul du sens de l'axe
                Dim Axe = LienPr(3)
                Axe = Démonter(Axe, Dessin1.Matrice, New Vecteur)
                Axe = Monter(Axe, Transformation.Matrice, Transformation.Vecteur)
                Axe = Monter(Axe, Dessin1.Matrice, New Vecteur)
                LienPr.Remove(3)
                LienPr.Add(Axe, , 3)
                'Calcul de la position du vecteur
                Coord1 = CType(LienPr(4), Coordonnées)
                Coord1 = Replace(Coord1, Dessin1.Matrice, New Vecteur)
                Coord1 = Déplace(Coord1, Transformation.Matrice, Transformation.Vecteur)
                Coord1 = Déplace(Coord1, Dessin1.Matrice, New Vecteur)
                LienPr.Remove(4)
                LienPr.Add(Coord1, , 4)
                Entité.LienPrincipal = LienPr
            End If
            ' The referent link gets exactly the same treatment as the main link above.
            If Symbl.LienRéférent(1) And Symbl.LienRéférent.Count > 2 Then
                Dim LienRf As New Collection
                For Each Elément In Symbl.LienRéférent
                    LienRf.Add(Elément)
                Next
                Dim Axe = LienRf(3)
                Axe = Démonter(Axe, Dessin1.Matrice, New Vecteur)
                Axe = Monter(Axe, Transformation.Matrice, Transformation.Vecteur)
                Axe = Monter(Axe, Dessin1.Matrice, New Vecteur)
                LienRf.Remove(3)
                LienRf.Add(Axe, , 3)
                Coord1 = CType(LienRf(4), Coordonnées)
                Coord1 = Replace(Coord1, Dessin1.Matrice, New Vecteur)
                Coord1 = Déplace(Coord1, Transformation.Matrice, Transformation.Vecteur)
                Coord1 = Déplace(Coord1, Dessin1.Matrice, New Vecteur)
                LienRf.Remove(4)
                LienRf.Add(Coord1, , 4)
                Entité.LienRéférent = LienRf
            End If
        Else
            Entité = Monter(Entité, Transformation.Matrice, Transformation.Vecteur)
        End If

    End Sub

    Private Sub MnuDéplacementCopie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDéplacementCopie.Click
        ' This only flips the flag. The mode returns to "Déplacer" when at least one
        ' transformation has been recorded, and is cleared otherwise.
        Copie = Not Copie
        If Copie Then
            AfficheInfoBulle(Déplacement1.Nom & " avec copie")
        Else
            AfficheInfoBulle(Déplacement1.Nom & " sans copie")
        End If

        If Déplacements.Count > 0 Then
            Mode = "Déplacer"
        Else
            Mode = ""
        End If
        HelpProvider1.SetHelpKeyword(Me, "Avec ou sans copie (dessin 2D)")
    End Sub

    Private Sub MnuDéplacementInverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDéplacementInverse.Click
        Mode = "Déplacer"
        HelpProvider1.SetHelpKeyword(Me, "Inverse (dessin 2D)")
        DéplacementInverse()

        If Copie Then
            AfficheInfoBulle("Sélectionner l'élément pour " & Déplacement1.Typ & " avec copie")
        Else
            AfficheInfoBulle("Sélectionner l'élément pour " & Déplacement1.Typ & " sans copie")
        End If
    End Sub

    Private Sub DéplacementInverse()
        ' The type is saved first because Déplacement1 is replaced below, and the new entry must
        ' keep the original type.
        Dim Typ As String = Déplacement1.Typ
        If Déplacement1.Typ = "Homothétie" Then
            Dim Coef As Double = Déplacement1.Matrice(0, 0)
            Dim VectInverse = Déplacement1.Vecteur
            ' For a homothety of ratio k and centre c, x' = k·x + (1 − k)·c, so the stored vector
            ' V is (1 − k)·c. The inverse has ratio 1/k and vector (1 − 1/k)·c = (1 − 1/k)·V/(1 −
            ' k). Example: k = 2 and c = (3,0,0) give V = (−3,0,0), and the inverse is 0.5·x +
            ' 1.5, which still fixes x = 3. With a Coef of 1 the stored vector is zero and is kept.
            ' A Coef of 0 yields NaN or infinity here rather than an exception.
            If Coef <> 1 Then
                VectInverse.X = (1 - 1 / Coef) * VectInverse.X / (1 - Coef)
                VectInverse.Y = (1 - 1 / Coef) * VectInverse.Y / (1 - Coef)
                VectInverse.Z = (1 - 1 / Coef) * VectInverse.Z / (1 - Coef)
            End If
            Déplacement1 = New Déplacement(1 / Coef, New Coordonnées(0.0, 0.0, 0.0))
            Déplacement1.Vecteur = VectInverse

        ElseIf Déplacement1.Typ = "Symétrie" Then
            ' A symmetry is left without an inverse. Nothing is recorded and Déplacement1 is
            ' unchanged.
            MsgBox("Pas d'inverse possible", MsgBoxStyle.Information, "Déplacement")
            Exit Sub
        Else
            ' For x' = M·x + V, the inverse is x = M⁻¹·x' − M⁻¹·V. For a pure translation with M
            ' as the identity and V = (3,4,0), this gives the vector (−3,−4,0).
            Dim MatInv(2, 2) As Double
            Inverse(Déplacement1.Matrice, MatInv)
            Dim Coord3D = New Coordonnées(Déplacement1.Vecteur.X, Déplacement1.Vecteur.Y, Déplacement1.Vecteur.Z)
            Dim VectInverse = Déplace(Coord3D, MatInv, New Vecteur(0, 0, 0))
            Déplacement1 = New Déplacement(1, New Coordonnées(0.0, 0.0, 0.0))
            Déplacement1.Matrice = MatInv
            Déplacement1.Vecteur = New Vecteur(-VectInverse.X, -VectInverse.Y, -VectInverse.Z)
        End If
        ' The inverse is appended as a new numbered entry and becomes current, so the original
        ' stays available in Déplacements.
        Déplacement1.Nom = "Déplacement N°" & Déplacements.Count + 1 & " (" & Typ & " Inverse)"
        Déplacement1.Typ = Typ
        Déplacements.Add(Déplacement1)
        Refresh()
    End Sub

    Private Sub MnuDéplacementRotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDéplacementRotation.Click
        ' This only sets the mode, a tip and no context menu. The centre and angle are taken by
        ' later clicks.
        Mode = "Déplacement Rotation"
        AfficheInfoBulle("ROTATION: centre & angle")
        HelpProvider1.SetHelpKeyword(Me, "Rotation (dessin 2D)")
        Me.ContextMenu = Nothing
    End Sub

End Class
