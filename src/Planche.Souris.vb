' Drives drag-editing of the drawing and a few line edits on the Planche form. While the mouse
' moves, Dessin1_Bougée reads the shared Mode string, with TypEdit and IdEdit choosing the grabbed
' part. It rewrites the working entity (Droite1, Cercle1, CourbeLT1, Bézier1, Symbole1, Cote1 or
' Texte1) from the cursor, empties EntitésSélectionnées and redraws it through Voir. When Dessin1
' reports that the movement has stopped, Dessin1_Stopée swaps each drag mode name for a non-drag
' one, so further moves no longer edit. The menu handlers change Droite1 directly (length, colour,
' direction) or only set Mode and the prompt for choosing a new origin or end.
Imports System.Math, Vallevo.ModuleGéométrie, Vallevo.ModuleGlobal, System.Drawing.Drawing2D
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "Editer"

    ''' <summary>
    ''' X, Y and Z serve as the model point for lines, circles and curves, while H and V, with
    ''' Dessin1.Profondeur as depth, serve for symbols, dimensions and texts.
    ''' </summary>
    Private Sub Dessin1_Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double) Handles Dessin1.Bougée

        ' The rounded H and V are shown on every move, whatever the mode, before any branch can
        ' exit.
        HV.Text = Math.Round(H) & "               " & Math.Round(V)
        Select Case Mode
            'BOUGER
            Case "Editer Droite Down"
                ' TypEdit picks the grabbed part: 0 moves only the origin, 1 only the end, and any
                ' other value drags the whole line.
                If TypEdit = 0 Then 'ORIGINE
                    Droite1.Pt0 = New Coordonnées(X, Y, Z) 'déplacer origine
                ElseIf TypEdit = 1 Then 'EXTREMITE
                    Droite1.Pt1 = New Coordonnées(X, Y, Z) 'déplacer Entremité
                Else 'DEPLACER
                    ' The vector is taken before either end is touched, so the line keeps its
                    ' direction and length and its midpoint lands on the cursor. Example: Pt0
                    ' (0,0,0), Pt1 (4,2,0) and cursor (10,10,0) give vect (4,2,0), Pt0 (8,9,0) and
                    ' Pt1 (12,11,0).
                    Dim vect As New Vecteur(Droite1.Pt0, Droite1.Pt1)
                    Droite1.Pt0.X = X - vect.X / 2 'déplacer droite
                    Droite1.Pt0.Y = Y - vect.Y / 2 'déplacer droite
                    Droite1.Pt0.Z = Z - vect.Z / 2 'déplacer droite
                    Droite1.Pt1.X = X + vect.X / 2 'déplacer droite
                    Droite1.Pt1.Y = Y + vect.Y / 2 'déplacer droite
                    Droite1.Pt1.Z = Z + vect.Z / 2 'déplacer droite
                End If
                'Mise à jour -- droit
                EntitésSélectionnées = New Collection
                Voir(Droite1)
                Me.Refresh()
                Me.Refresh()
                Exit Sub

            Case "Editer Cercle Down"
                If TypEdit = 0 Then 'CENTRE
                    Cercle1.Vecteur.X = X
                    Cercle1.Vecteur.Y = Y
                    Cercle1.Vecteur.Z = Z
                ElseIf TypEdit = 1 Then 'RAYON
                    ' The radius is the distance from the centre to the cursor, so the cursor need
                    ' not lie on the old circle.
                    Cercle1.Rayon = DistPP(Cercle1.Centre.Coor, New Coordonnées(X, Y, Z))
                ElseIf TypEdit = 2 Then 'ALPHA0
                    Cercle1.Alpha0 = Cercle1.AlphaPoint(New Coordonnées(X, Y, Z))
                ElseIf TypEdit = 3 Then 'ALPHA1
                    Cercle1.Alpha1 = Cercle1.AlphaPoint(New Coordonnées(X, Y, Z))
                End If
                'Mise à jour  -  Cercle
                If Cercle1.Rayon > 0 Then
                    ' Reached only while Rayon is positive: a zero radius from a cursor on the
                    ' centre is stored, but it is neither validated nor drawn until a later move
                    ' makes it positive.
                    EntitésSélectionnées = New Collection
                    Cercle1.Valider(36)
                    Voir(Cercle1)
                    Me.Refresh()
                End If
                Exit Sub

            Case "Editer Courbe LT Down"
                Dim tgt As New Coordonnées, tgt_1 As New Coordonnées
                ' IdEdit 0 means no point or tangent is grabbed, so the move is ignored.
                If IdEdit = 0 Then Exit Sub
                Dim Routtgt, Routtgt_1 As Double
                ' Tangentes0(i) is the tangent leaving Lieu(i) and is set to twice the offset from
                ' that point to the cursor, so the handle sits at half the tangent. Example:
                ' Lieu(2) at (1,1,0) and the cursor at (2,1,0) give (2,0,0).
                If TypEdit = 0 Then 'Point Lié.. tangente sortante
                    If CourbeLT1.Tangentes0.Count < IdEdit Then Exit Sub
                    tgt = CourbeLT1.Tangentes0.Item(IdEdit)
                    ' For the first point there is no preceding tangent, so tgt_1 stays a fresh
                    ' Coordonnées and is never stored.
                    If IdEdit - 1 > 0 Then tgt_1 = CourbeLT1.Tangentes1.Item(IdEdit - 1)
                    'Pt lié--> même vecteur tangent
                    tgt.X = 2 * (X - CourbeLT1.Lieu(IdEdit).X)
                    tgt.Y = 2 * (Y - CourbeLT1.Lieu(IdEdit).Y)
                    tgt.Z = 2 * (Z - CourbeLT1.Lieu(IdEdit).Z)
                    Routtgt = Sqrt(tgt.X ^ 2 + tgt.Y ^ 2 + tgt.Z ^ 2)
                    Routtgt_1 = Sqrt(tgt_1.X ^ 2 + tgt_1.Y ^ 2 + tgt_1.Z ^ 2)
                    ' The incoming tangent of the previous span keeps its own length but takes the
                    ' new direction, so the curve stays smooth through the point. A zero-length
                    ' new tangent leaves it as it was.
                    If IdEdit - 1 > 0 And Routtgt > 0 Then
                        tgt_1.X = tgt.X * Routtgt_1 / Routtgt
                        tgt_1.Y = tgt.Y * Routtgt_1 / Routtgt
                        tgt_1.Z = tgt.Z * Routtgt_1 / Routtgt
                    End If
                    ' Remove followed by Add with Before set to the same index replaces the entry
                    ' in place, keeping the 1-based positions aligned with Lieu.
                    CourbeLT1.Tangentes0.Remove(IdEdit)
                    CourbeLT1.Tangentes0.Add(tgt, , IdEdit)
                    If IdEdit - 1 > 0 Then
                        CourbeLT1.Tangentes1.Remove(IdEdit - 1)
                        CourbeLT1.Tangentes1.Add(tgt_1, , IdEdit - 1)
                    End If


                ElseIf TypEdit = 1 Then 'Point Lié.. tangente rentrante
                    If CourbeLT1.Tangentes1.Count < IdEdit Then Exit Sub
                    ' Tangentes1(i) arrives at Lieu(i + 1), so its handle is mirrored about that
                    ' point: the value is minus twice the offset to the cursor. Example: Lieu(3)
                    ' at (5,0,0) and the cursor at (4,0,0) give (2,0,0) for Tangentes1(2).
                    tgt_1 = CourbeLT1.Tangentes1.Item(IdEdit)
                    If IdEdit + 1 <= CourbeLT1.Tangentes0.Count Then tgt = CourbeLT1.Tangentes0.Item(IdEdit + 1)
                    'Pt lié--> même vecteur tangent
                    tgt_1.X = -2 * (X - CourbeLT1.Lieu(IdEdit + 1).X)
                    tgt_1.Y = -2 * (Y - CourbeLT1.Lieu(IdEdit + 1).Y)
                    tgt_1.Z = -2 * (Z - CourbeLT1.Lieu(IdEdit + 1).z)
                    Routtgt = Sqrt(tgt.X ^ 2 + tgt.Y ^ 2 + tgt.Z ^ 2)
                    Routtgt_1 = Sqrt(tgt_1.X ^ 2 + tgt_1.Y ^ 2 + tgt_1.Z ^ 2)
                    ' This mirrors the outgoing case: the next span's outgoing tangent keeps its
                    ' length and copies the new direction. After the last point there is no such
                    ' tangent, so only Tangentes1 is rewritten.
                    If IdEdit + 1 <= CourbeLT1.Tangentes0.Count And Routtgt_1 > 0 Then
                        tgt.X = tgt_1.X * Routtgt / Routtgt_1
                        tgt.Y = tgt_1.Y * Routtgt / Routtgt_1
                        tgt.Z = tgt_1.Z * Routtgt / Routtgt_1
                        CourbeLT1.Tangentes0.Remove(IdEdit + 1)
                        CourbeLT1.Tangentes0.Add(tgt, , IdEdit + 1)
                    End If
                    CourbeLT1.Tangentes1.Remove(IdEdit)
                    CourbeLT1.Tangentes1.Add(tgt_1, , IdEdit)

                Else
                    'Changer position du Point de la CourbeLT
                    If CourbeLT1.Lieu.Count < IdEdit Then Exit Sub
                    ' tgt is reused here as the new position of point IdEdit; the tangents are
                    ' left untouched.
                    tgt.X = X
                    tgt.Y = Y
                    tgt.Z = Z
                    CourbeLT1.Lieu.Remove(IdEdit)
                    CourbeLT1.Lieu.Add(tgt, , IdEdit)
                End If
                ' ValiderRapide runs after every kind of curve edit, before the curve is redrawn.
                CourbeLT1.ValiderRapide()
                EntitésSélectionnées = New Collection
                Voir(CourbeLT1)
                Me.Refresh()
                Exit Sub


            Case "Editer Bézier Down"
                Dim ptÀmener As New Coordonnées
                ptÀmener.X = X
                ptÀmener.Y = Y
                ptÀmener.Z = Z
                ' Control point IdEdit of Réseau is replaced in place by the cursor point, then
                ' Valider runs before the curve is drawn.
                Bézier1.Réseau.Remove(IdEdit)
                Bézier1.Réseau.Add(ptÀmener, , IdEdit)
                Bézier1.Valider()
                EntitésSélectionnées = New Collection
                Voir(Bézier1)
                Me.Refresh()
                Exit Sub

            Case "Edit lien référent" '
                'RECUPERER  id  --> 1er clic
                'DEPLACER  id  -->  souris bougée
                'DEPOSER  nouveau  N°de id  --> 2nd clic
                If Symbole1.LienRéférent.Count > 2 Then
                    'If symbole appartient au même paramétrable
                    'Lieu.item(id)=Position
                    Select Case Symbole1.LienRéférent.Item(3).GetType().ToString
                        ' Item 3 of LienRéférent is the support and item 4 the linked point. The
                        ' support's kind is told from its full nested type name, so renaming the
                        ' class inside ModuleGéométrie would stop these branches from matching.
                        Case "Vallevo.ModuleGéométrie+Droite"
                            Dim uDr As Droite = Symbole1.LienRéférent.Item(3)
                            ' The cursor, taken in the view plane at the drawing depth, is
                            ' projected on the line through Upoint, and the line's indexer turns
                            ' that parameter back into a point.
                            Dim élément As New Coordonnées(H, V, Dessin1.Profondeur)
                            élément = uDr(uDr.Upoint(élément))
                            ' The old point is removed and the new one appended, so it returns to
                            ' index 4 only when the collection held exactly four items.
                            Symbole1.LienRéférent.Remove(4)
                            Symbole1.LienRéférent.Add(élément, , , )
                            Exit Select
                        Case "Vallevo.ModuleGéométrie+Cercle"
                            Dim CercleSupport As Cercle = Symbole1.LienRéférent.Item(3)
                            Dim élément As New Coordonnées(H, V, Dessin1.Profondeur)
                            ' U is kept only when it lies strictly between Alpha0 and Alpha1, in
                            ' either order. With Alpha0 0.5 and Alpha1 2, U 1 is placed on the
                            ' arc, while U 2.5 leaves the point where it was, though the symbol is
                            ' still redrawn.
                            Dim U As Double = CercleSupport.AlphaPoint(élément)
                            'Si Point est entre Alpha0 et Alpha1: dépôser le Point
                            If (U > CercleSupport.Alpha0 And U < CercleSupport.Alpha1) Or (U > CercleSupport.Alpha1 And U < CercleSupport.Alpha0) Then
                                élément = CercleSupport.PointAlpha(U)
                                Symbole1.LienRéférent.Remove(4)
                                Symbole1.LienRéférent.Add(élément, , , )
                            End If
                            Exit Select
                        Case Else
                            Exit Select
                    End Select
                    EntitésSélectionnées = New Collection
                    Voir(Symbole1)
                    Me.Refresh()
                End If
                Exit Sub

            Case "Edit lien principal" '
                'RECUPERER  id  --> 1er clic
                'DEPLACER  id  -->  souris bougée
                'DEPOSER  nouveau  N°de id  --> 2nd clic
                If Symbole1.LienPrincipal.Count > 2 Then
                    'If symbole appartient au même paramétrable
                    'Lieu.item(id)=Position
                    Select Case Symbole1.LienPrincipal.Item(3).GetType().ToString
                        ' This is the same projection as for the referent link, applied to items 3
                        ' and 4 of LienPrincipal.
                        Case "Vallevo.ModuleGéométrie+Droite"
                            Dim uDr As Droite = Symbole1.LienPrincipal.Item(3)
                            Dim élément As New Coordonnées(H, V, Dessin1.Profondeur)
                            élément = uDr(uDr.Upoint(élément))
                            Symbole1.LienPrincipal.Remove(4)
                            Symbole1.LienPrincipal.Add(élément, , , )
                            Exit Select
                        Case "Vallevo.ModuleGéométrie+Cercle"
                            Dim CercleSupport As Cercle = Symbole1.LienPrincipal.Item(3)
                            Dim élément As New Coordonnées(H, V, Dessin1.Profondeur)
                            Dim U As Double = CercleSupport.AlphaPoint(élément)
                            'Si Point est entre Alpha0 et Alpha1: dépôser le Point
                            If (U > CercleSupport.Alpha0 And U < CercleSupport.Alpha1) Or (U > CercleSupport.Alpha1 And U < CercleSupport.Alpha0) Then
                                élément = CercleSupport.PointAlpha(U)
                                Symbole1.LienPrincipal.Remove(4)
                                Symbole1.LienPrincipal.Add(élément, , , )
                            End If
                            Exit Select
                        Case Else
                            Exit Select
                    End Select
                    EntitésSélectionnées = New Collection
                    Voir(Symbole1)
                    Me.Refresh()
                End If

            ' HVA "A" with at least two main links follows a line held as item 2 and otherwise
            ' keeps its position. HVA "HVA" with exactly two links follows a line in item 2 or
            ' else moves freely. Any other case moves freely to (H, V, Profondeur).
            Case "Edit position symbole"
                'écriture
                If Symbole1.HVA = "A" And Symbole1.LienPrincipal.Count >= 2 Then
                    'If symbole appartient à une droite
                    If Symbole1.LienPrincipal.Item(2).GetType().ToString = "Vallevo.ModuleGéométrie+Droite" Then
                        Dim uDr As Droite = Symbole1.LienPrincipal.Item(2)
                        Dim NouvPosition As Coordonnées = uDr(uDr.Upoint(New Coordonnées(H, V, Dessin1.Profondeur)))
                        Symbole1.Position = New Vecteur(NouvPosition.X, NouvPosition.Y, NouvPosition.Z)
                    End If
                ElseIf Symbole1.HVA = "HVA" And Symbole1.LienPrincipal.Count = 2 Then
                    If Symbole1.LienPrincipal.Item(2).GetType().ToString = "Vallevo.ModuleGéométrie+Droite" Then
                        Dim uDr As Droite = Symbole1.LienPrincipal.Item(2)
                        Dim NouvPosition As Coordonnées = uDr(uDr.Upoint(New Coordonnées(H, V, Dessin1.Profondeur)))
                        Symbole1.Position = New Vecteur(NouvPosition.X, NouvPosition.Y, NouvPosition.Z)
                    Else
                        Symbole1.Position = New Vecteur(H, V, Dessin1.Profondeur)
                    End If
                Else
                    Symbole1.Position = New Vecteur(H, V, Dessin1.Profondeur)
                End If
                EntitésSélectionnées = New Collection
                Voir(Symbole1)
                Me.Refresh()
                Exit Sub


            Case "Glisser/déposer une cote"
                ' ReplaceCote receives the view-plane position, and unlike the earlier branches no
                ' Refresh is issued here. Dragging and adjusting share this handling and differ
                ' only in the mode Dessin1_Stopée restores.
                ReplaceCote(H, V)
                EntitésSélectionnées = New Collection
                Voir(Cote1)
                Exit Sub
            Case "Ajuster une cote"
                ReplaceCote(H, V)
                EntitésSélectionnées = New Collection
                Voir(Cote1)
                Exit Sub
            Case "Glisser/déposer un texte"
                ReplaceTexte(H, V)
                EntitésSélectionnées = New Collection
                Voir(Texte1)
                Exit Sub
            Case "Ajuster un texte"
                ReplaceTexte(H, V)
                EntitésSélectionnées = New Collection
                Voir(Texte1)
        End Select

    End Sub

    ''' <summary>
    ''' Each drag mode is swapped for a non-drag mode, so later moves no longer edit; any mode not
    ''' listed is left as it is.
    ''' </summary>
    Private Sub Dessin1_Stopée() Handles Dessin1.Stopée
        Select Case Mode
            'BOUGER
            Case "Editer Droite Down"
                Mode = "Editer Droite"
            Case "Editer Cercle Down"
                Mode = "Editer Cercle"
            ' The curve drag returns to "Editer Courbe MiCô", not to a name built from "Courbe
            ' LT".
            Case "Editer Courbe LT Down"
                Mode = "Editer Courbe MiCô"
            Case "Editer Bézier Down"
                Mode = "Editer Courbe Bézier"
            Case "Edit lien référent"
                Mode = "Symbole"
            Case "Edit lien principal"
                Mode = "Symbole"
            Case "Edit position symbole"
                Mode = "Symbole"
            ' Drag-and-drop of a dimension or text returns to its edit mode, while adjusting
            ' returns to the plain "Cote" or "Texte" mode.
            Case "Glisser/déposer une cote"
                Mode = "Editer cote"
            Case "Ajuster une cote"
                Mode = "Cote"
            Case "Glisser/déposer un texte"
                Mode = "Editer texte"
            Case "Ajuster un texte"
                Mode = "Texte"
        End Select
    End Sub

#End Region

#Region "Modifier des éléments"

    ''' <summary>
    ''' Asks for a new length, then stretches or shrinks the line from its origin along its
    ''' direction.
    ''' </summary>
    Private Sub MnuModifDroiteLongueur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifDroiteLongueur.Click
        Dim nLong As Double
        Dim ÉdLong As New EditeurLongueur
        ÉdLong.Text = "LONGUEUR"
        ÉdLong.Aide("Longeur (modifier une droite en 2D)")
        ' The dialog is preloaded with the current length and reopened until a positive value is
        ' given. Cancel disposes it and leaves the line unchanged.
        Do
            ÉdLong.Nombre = Droite1.Longueur
            If ÉdLong.ShowDialog() = DialogResult.OK Then
                nLong = ÉdLong.Nombre
            Else
                nLong = 1
                ÉdLong.Dispose()
                Me.Refresh()
                Exit Sub
            End If
        Loop Until nLong > 0
        ' Pt0 and Pt1 are replaced by the Origine and Extrémité coordinates and the parameters
        ' reset to 0 and 1, so the length read next and the scaling below work on those two end
        ' points.
        Droite1.Pt0 = Droite1.Origine.Coor
        Droite1.u0 = 0
        Droite1.Pt1 = Droite1.Extrémité.Coor
        Droite1.u1 = 1
        Dim [long] As Double = Droite1.Longueur
        If [long] > 0 Then
            ' Pt1 is moved along the unit direction from Pt0. Example: Pt0 (0,0,0), Pt1 (3,4,0),
            ' length 5 and nLong 10 give Pt1 (6,8,0). A zero-length line has no direction and is
            ' left as it is.
            Droite1.Pt1.X = Droite1.Pt0.X + nLong * (Droite1.Pt1.X - Droite1.Pt0.X) / [long]
            Droite1.Pt1.Y = Droite1.Pt0.Y + nLong * (Droite1.Pt1.Y - Droite1.Pt0.Y) / [long]
            Droite1.Pt1.Z = Droite1.Pt0.Z + nLong * (Droite1.Pt1.Z - Droite1.Pt0.Z) / [long]
        End If
        EntitésSélectionnées = New Collection
        Voir(Droite1)
        ÉdLong.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers in this file, this one stores the edited Droite1 back into
    ''' Géométrie, leaves line editing and resets Droite1 to a fresh line.
    ''' </summary>
    Private Sub MnuModifDroiteCouleur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifDroiteCouleur.Click
        'CHOISIR UNE COULEUR POUR LA DROITE
        ColorDialog1.Color = Droite1.Couleur
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            ' The paper colour is refused because the line would not show against the background;
            ' nothing is changed and edit mode is kept.
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" + Chr(13) + "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
                Exit Sub
            End If
            Droite1.Couleur = ColorDialog1.Color
            ' Remove followed by Add before Iédit keeps the line at the same position in
            ' Géométrie.
            Géométrie.Remove(Iédit)
            Géométrie.Add(Droite1, , Iédit)
            PetitPoucet()
            Mode = "Editer"
            Me.ContextMenu = MenuSélectionner
            HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
            AfficheInfoBulle("EDITER: Sélectionner" + Chr(13) + "Une droite, un cercle, une courbe," + Chr(13) + "une cote, ou un texte")
            Droite1 = New Droite(0, 1)
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Swapping the ends reverses the line's direction without moving it; ftemp holds the origin
    ''' while it is overwritten.
    ''' </summary>
    Private Sub MnuModifDroiteSens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifDroiteSens.Click
        Dim ftemp As Coordonnées = Droite1.Pt0
        Droite1.Pt0 = Droite1.Pt1
        Droite1.Pt1 = ftemp
        EntitésSélectionnées = New Collection
        Voir(Droite1)
    End Sub

    ''' <summary>
    ''' Nothing on the line changes here; only the mode, prompt and help topic are set for choosing
    ''' a new origin.
    ''' </summary>
    Private Sub MnuModifDroiteOrigine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifDroiteOrigine.Click
        'EDITER l'ORIGINE D'UN DROITE
        Mode = "Editer Origine Droite"
        AfficheInfoBulle("Sélectionner un point" + Chr(13) + "comme Origine de la droite")
        HelpProvider1.SetHelpKeyword(Me, "Origine (modifier une droite en 2D)")
    End Sub

    ''' <summary>
    ''' As for the origin, only the mode, prompt and help topic change; the line keeps its current
    ''' end for now.
    ''' </summary>
    Private Sub MnuModifDroiteExtrémité_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifDroiteExtrémité.Click
        'EDITER l'EXTREMITE D'UN DROITE
        Mode = "Editer Extrémité Droite"
        AfficheInfoBulle("Sélectionner un point" + Chr(13) + "comme Extrémité de la droite")
        HelpProvider1.SetHelpKeyword(Me, "Extrémité (modifier une droite en 2D)")
    End Sub

#End Region

End Class
