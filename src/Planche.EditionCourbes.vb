' Event handlers and helpers of the drawing form that edit an existing curve, text, dimension or
' symbol and start a copy operation. Menu handlers act on the working objects CourbeLT1, Bézier1,
' Texte1, Cote1 and Symbole1. Many of them only set Mode and the help text, so the next mouse
' click is routed to the matching step. Edited objects are validated, put back at index Iédit in
' Géométrie and redrawn through Voir or Refresh, and EntitésSélectionnées is emptied before each
' redraw. Shared state such as IdEdit, Shift, Où, Rep and Mode must be set by earlier steps before
' these methods run.
Imports System.Math
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "Déclaration des variables"

#End Region

#Region "Modifier une courbe Jaltario"
    Private Sub MnuModifMiCôInverser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifMiCôInverser.Click
        'Inverser le sens d'une Courbe LT
        Dim Lieu As New Collection
        Dim Tg0 As New Collection
        Dim Tg1 As New Collection
        Dim T As New Coordonnées
        For i As Integer = 1 To CourbeLT1.Lieu.Count
            Lieu.Add(CourbeLT1.Lieu(CourbeLT1.Lieu.Count + 1 - i))
        Next
        ' Loops on the count of Tangentes0 and reads Tangentes1 with the same index, so both lists
        ' must hold the same number of vectors. Reversing the direction of travel flips every
        ' tangent vector's sign and swaps the two roles. The new Tangentes1 list is therefore the
        ' old Tangentes0 list reversed and negated, and the new Tangentes0 list is the old
        ' Tangentes1 list treated the same way.
        For i As Integer = 1 To CourbeLT1.Tangentes0.Count
            T = CourbeLT1.Tangentes0(CourbeLT1.Tangentes0.Count + 1 - i)
            Tg1.Add(New Coordonnées(-T.X, -T.Y, -T.Z))
            T = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count + 1 - i)
            Tg0.Add(New Coordonnées(-T.X, -T.Y, -T.Z))
        Next
        ' The three collections are replaced before Valider is called, so validation sees points
        ' and tangents in the same new order.
        CourbeLT1.Lieu = Lieu
        CourbeLT1.Tangentes0 = Tg0
        CourbeLT1.Tangentes1 = Tg1
        CourbeLT1.Valider()

        EntitésSélectionnées = New Collection
        Voir(CourbeLT1)
        AfficheInfoBulle("Inverser le sens de la courbe")
        HelpProvider1.SetHelpKeyword(Me, "Inverser le sens d' une courbe MiCôSystème en 2D")

    End Sub

    Private Sub MnuModifMicoCouleur_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifMicoCouleur.Click
        'Changer la couleur d'une Courbe LT
        ColorDialog1.Color = CourbeLT1.Couleur
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            ' Choosing the background colour is refused because the curve would vanish on the
            ' sheet; the dialog result is then dropped and nothing changes.
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & vbCr & _
                    "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
                Exit Sub
            Else
                CourbeLT1.Couleur = ColorDialog1.Color
                CourbeLT1.Visible = True
                CourbeLT1.Valider()
                ' Remove followed by Add with Before set to Iédit puts the edited curve back at
                ' the same index in Géométrie.
                Géométrie.Remove(Iédit)
                Géométrie.Add(CourbeLT1, , Iédit)
                PetitPoucet()
                ' Leaving the edit returns the form to general selection mode with its context
                ' menu and help text.
                Mode = "Editer"
                Me.ContextMenu = MenuSélectionner
                HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                "Une droite, un cercle, une courbe," & vbCr & _
                "une cote, ou un texte")
                ' The working curve is replaced by an empty one, so a later edit does not start
                ' from this curve.
                CourbeLT1 = New CourbeLT(New Collection)
                Refresh()
            End If
        End If
    End Sub
#End Region

#Region "Modifier une courbe de Bézier"
    Private Sub RemplacerPointCourbeBézier(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        'Remplacer un point clicqué dans le réseau d'une courbe de Bézier
        If Defpoint(X, Y, Z, H, V) Then
            Point1 = New Point3D(X, Y, Z)
        Else
            Exit Sub
        End If
        ' IdEdit is a 1-based index into the control net; an index past the end leaves the curve
        ' as it is.
        If Bézier1.Réseau.Count < IdEdit Then Exit Sub
        ' Remove then Add before the same index swaps the point in place and keeps the order of
        ' the control net.
        Bézier1.Réseau.Remove(IdEdit)
        Bézier1.Réseau.Add(Point1.Coor, , IdEdit)
        Bézier1.Valider()
        EntitésSélectionnées = New Collection
        Voir(Bézier1)
        ' Returns to the Bézier edit mode so another element of the same curve can be picked next.
        Mode = "Editer Courbe Bézier"
        AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & vbCr & _
               "Shift = valeurs numériques")
        HelpProvider1.SetHelpKeyword(Me, "Modifier un point du réseau sur une courbe de Bézier (2D)")
    End Sub
    Private Sub MenuModifCourbeBézier_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MenuModifCourbeBézier.Popup
        ' Called before the label is built, so the menu shows the IdEdit value left by this call
        ' for the current curve.
        RepèreDansBézier(Bézier1)
        MnuModifBézierRemplacer.Text = "Remplacer le point N°" & IdEdit
        AfficheInfoBulle("Modifier la courbe de Bézier")
    End Sub
    Private Sub MnuModifBézierRemplacer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifBézierRemplacer.Click
        ' Only switches Mode; the point is replaced on a later click while this mode is active.
        Mode = "Remplacer Point Courbe Bézier"
        AfficheInfoBulle("Sélectionner un point" & vbCr & _
        "Pour remplacer le point N°" & IdEdit)
        HelpProvider1.SetHelpKeyword(Me, "Modifier un point du réseau sur une courbe de Bézier (2D)")
    End Sub

    Private Sub EditerCourbeBézier()
        'Modifier un point du réseau d'une courbe de Bézier
        If Bézier1.Réseau.Count < 2 Then Exit Sub
        RepèreDansBézier(Bézier1)
        ' Shift chooses numeric entry. It is cleared at once so the modifier is used for one edit
        ' only.
        If Shift Then 'Entrer les coordonnées du point en valeurs numériques
            Shift = False
            AfficheInfoBulle("Sélectionner un point" & vbCr & _
                      "Pour remplacer le point N°" & IdEdit)
            HelpProvider1.SetHelpKeyword(Me, "Modifier un point du réseau sur une courbe de Bézier (2D)")
            Dim Form As New EditeurHV
            Dim A As Coordonnées = Bézier1.Réseau.Item(IdEdit)
            ' The stored point is mapped through Dessin1.Matrice so the dialog shows horizontal
            ' and vertical values in the current view.
            A = Déplace(A, Dessin1.Matrice)
            Form.Aide("Modifier un point du réseau sur une courbe de Bézier (2D)")
            Form.Text = "Point N°" & IdEdit
            Form.PositionHorizontale = A.X
            Form.PositionVerticale = A.Y
            Form.Echelle = Dessin1.EchDessin
            Form.Matrice = Dessin1.Matrice
            Form.Profondeur = Dessin1.Profondeur
            If Form.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The dialog returns only two values, so the view depth Dessin1.Profondeur becomes
                ' the third coordinate. Replace then maps the point back through the same matrix
                ' before storing it.
                A = New Coordonnées(Form.PositionHorizontale, Form.PositionVerticale, Dessin1.Profondeur)
                A = Replace(A, Dessin1.Matrice)
                Bézier1.Réseau.Remove(IdEdit)
                Bézier1.Réseau.Add(A, , IdEdit)
                Bézier1.Valider()
                Géométrie.Remove(Iédit)
                Géométrie.Add(Bézier1, , Iédit)
                PetitPoucet()
                Voir(Bézier1)
            End If
            ' The dialog is disposed whether it was accepted or cancelled.
            Form.Dispose()
        Else
            ' Without Shift, the point is moved with the mouse in the "Editer Bézier Down" mode
            ' instead of a dialog.
            Mode = "Editer Bézier Down"
        End If
    End Sub
    Private Sub MnuModifBézierSens_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifBézierSens.Click
        'Inverser le sens d'une courbe de Bézier
        Dim Lieu As New Collection
        ' Reversing the control net reverses the curve's direction. For example, P1, P2, P3
        ' becomes P3, P2, P1, and no tangent data has to change.
        For i As Integer = 1 To Bézier1.Réseau.Count
            Lieu.Add(Bézier1.Réseau(Bézier1.Réseau.Count + 1 - i))
        Next
        Bézier1.Réseau = Lieu
        Bézier1.Valider()

        EntitésSélectionnées = New Collection
        Voir(Bézier1)
        AfficheInfoBulle("Inverser le sens de la courbe")
        HelpProvider1.SetHelpKeyword(Me, "Inverser le sens d' une courbe de Bézier (2D)")

    End Sub

    Private Sub MnuModifBézierCouleur_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifBézierCouleur.Click
        'Changer la couleur d'une courbe de Bézier
        ColorDialog1.Color = Bézier1.Couleur
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & vbCr & _
                        "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
                Exit Sub
            Else
                Bézier1.Couleur = ColorDialog1.Color
                Bézier1.Visible = True
                Bézier1.Valider()
                Géométrie.Remove(Iédit)
                Géométrie.Add(Bézier1, , Iédit)
                PetitPoucet()
                Mode = "Editer"
                Me.ContextMenu = MenuSélectionner
                HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                "Une droite, un cercle, une courbe," & vbCr & _
                "une cote, ou un texte")
                Bézier1 = New Bézier(New Collection)
                Refresh()
            End If
        End If
    End Sub
#End Region

#Region "Editer/modifier la position d'un élément"
    Private Sub ReplaceTexte(ByVal H As Double, ByVal V As Double)
        'Remplacer un texte
        Texte1.Position = New Coordonnées(H, V, Dessin1.Profondeur)
        EntitésSélectionnées = New Collection
        Voir(Texte1)
    End Sub
    Private Sub ReplaceCote(ByVal H As Double, ByVal V As Double)
        'Remplacer une cote à 2 points
        Cote1.PointCote = New Point3D(H, V, Dessin1.Profondeur)
        ' The text point is set to the same point as the dimension point, so the label sits where
        ' the dimension was placed.
        Cote1.PointTexte = Cote1.PointCote
        EntitésSélectionnées = New Collection
        Voir(Cote1)
    End Sub
    ''' <summary>
    ''' Places or orients Symbole1 from a click at H, V. Each link collection, LienRéférent and
    ''' LienPrincipal, is used as an active flag in item 1, a second item, the linked line or circle
    ''' in item 3 and the picked point in item 4.
    ''' </summary>
    Private Sub Symboliser(ByVal H As Double, ByVal V As Double)
        Dim Pu As New Coordonnées(H, V, Dessin1.Profondeur)
        If Symbole1.Géométrie Is Nothing Then Exit Sub
        Symbole1.Tag = Me.Tag
        Dim Genre As String
        If Not Symbole1.LienRéférent Is Nothing Then
            ' With And and AndAlso at the same precedence, the flag and the count test are
            ' combined first. AndAlso then keeps item 4 from being read unless the link is active
            ' and has more than three items.
            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count > 3) AndAlso _
                (DistPP(Pu, CType(Symbole1.LienRéférent(4), Coordonnées)) < Près) Then
                ' A click near the stored point of the active referent link starts editing that
                ' link, and the rest of the method is skipped.
                Mode = "Edit lien référent"
                Return
            End If
        End If
        If Not Symbole1.LienPrincipal Is Nothing Then
            If Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count > 3) AndAlso _
                (DistPP(Pu, CType(Symbole1.LienPrincipal(4), Coordonnées)) < Près) Then
                Mode = "Edit lien principal"
                Return
            End If
        End If
        ' Genre lists the kinds Repère may find. Its value afterwards decides the branch, and Rep
        ' is the index of the element found in Géométrie.
        Genre = "Droite Cercle"
        Rep = Repère(Genre, Où, Près, Sauf, Dans)
        If Genre = "Droite" Then
            ' The line and the picked point Où are both taken into the drawing frame, so the
            ' angles below are measured in the view.
            Dim Dr As Droite = Monter(Géométrie(Rep), Dessin1.Matrice)
            Dim Pm As Coordonnées = Déplace(Où, Dessin1.Matrice)
            Select Case Symbole1.Hva
                Case "A"
                    Symbole1.Position = New Vecteur(Pm.X, Pm.Y, Dessin1.Profondeur)
                    ' An exactly vertical line gets ±PI/2 from the sign of its Y change, which
                    ' keeps the slope from dividing by zero.
                    If Dr.Pt1.X - Dr.Pt0.X = 0 Then
                        Symbole1.Orientation = Sign(Dr.Pt1.Y - Dr.Pt0.Y) * PI / 2
                    Else
                        ' Atan of the slope gives an angle in (-PI/2, PI/2), so the order of the
                        ' two ends does not matter. A line from (0,0) to (2,2) and one from (2,2)
                        ' to (0,0) both give PI/4.
                        Symbole1.Orientation = Atan((Dr.Pt1.Y - Dr.Pt0.Y) / (Dr.Pt1.X - Dr.Pt0.X))
                    End If
                    EntitésSélectionnées = New Collection
                    Voir(Symbole1)
                    ' Inserts the line before item 2, so LienPrincipal must already exist with at
                    ' least two items.
                    Symbole1.LienPrincipal.Add(Dr, , 2)
                    Mode = "Edit position symbole"
                    Return
                Case "HV"
                    If Not Symbole1.LienRéférent Is Nothing Then
                        If Symbole1.LienRéférent.Count > 1 Then
                            ' An active link holding only two items is completed with the picked
                            ' line and point as items 3 and 4.
                            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count = 2) Then
                                Symbole1.LienRéférent.Add(Dr)
                                Symbole1.LienRéférent.Add(Pm)
                                Voir(Géométrie(Rep))
                                Mode = "Edit lien référent"
                                Return
                            End If
                            ' When the link already has its four items and the picked line is the
                            ' stored one, only the stored picked point in item 4 is replaced.
                            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count >= 4) And _
                                Dr.Equals(Symbole1.LienRéférent(3)) Then
                                Symbole1.LienRéférent.Remove(4)
                                Symbole1.LienRéférent.Add(Pm, , 4)
                                Dessin1.Refresh()
                                Mode = "Edit lien référent"
                                Return
                            End If
                        End If
                    End If


                    ' The referent link is tried first, so the main link is changed only when the
                    ' referent link did not take the click. If neither applies, the mode is left
                    ' as it was.
                    If Not Symbole1.LienPrincipal Is Nothing Then
                        If Symbole1.LienPrincipal.Count > 1 Then
                            If Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count = 2) Then
                                Symbole1.LienPrincipal.Add(Dr)
                                Symbole1.LienPrincipal.Add(Pm)
                                Voir(Géométrie(Rep))
                                Mode = "Edit lien principal"
                                Return
                            End If
                            If Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count >= 4) And _
                                Dr.Equals(Symbole1.LienPrincipal(3)) Then
                                Symbole1.LienPrincipal.Remove(4)
                                Symbole1.LienPrincipal.Add(Pm, , 4)
                                Dessin1.Refresh()
                                Mode = "Edit lien principal"
                                Return
                            End If
                        End If
                    End If
                Case "HVA"
                    ' Uses a 1e-6 tolerance rather than the exact zero test of case "A". A
                    ' vertical line gives -PI/2, and the symbol is placed at the picked point with
                    ' an inactive link holding only the line.
                    If Abs(Dr.Pt1.X - Dr.Pt0.X) < 10 ^ -6 Then
                        Symbole1.Orientation = -PI / 2
                        Symbole1.Position = New Vecteur(Pm.X, Pm.Y, Dessin1.Profondeur)
                        EntitésSélectionnées = New Collection
                        Voir(Symbole1)
                        Symbole1.LienPrincipal = New Collection
                        Symbole1.LienPrincipal.Add(False)
                        Symbole1.LienPrincipal.Add(Dr)
                        Mode = "Edit position symbole"
                        Return
                    ElseIf Abs(Dr.Pt1.Y - Dr.Pt0.Y) < 10 ^ -6 Then
                        Symbole1.Orientation = 0
                        Symbole1.Position = New Vecteur(Pm.X, Pm.Y, Dessin1.Profondeur)
                        EntitésSélectionnées = New Collection
                        Voir(Symbole1)
                        Symbole1.LienPrincipal = New Collection
                        Symbole1.LienPrincipal.Add(False)
                        Symbole1.LienPrincipal.Add(Dr)
                        Mode = "Edit position symbole"
                        Return
                    Else
                        ' A slanted line gives no position here. It builds an active four-item
                        ' link of flag, origin, line and picked point, and the next step is the
                        ' main link edit.
                        Symbole1.Orientation = 0
                        Symbole1.LienPrincipal = New Collection
                        Symbole1.LienPrincipal.Add(True)
                        Symbole1.LienPrincipal.Add(New Coordonnées(0, 0, 0))
                        Symbole1.LienPrincipal.Add(Dr)
                        Symbole1.LienPrincipal.Add(Pm)
                        Voir(Géométrie(Rep))
                        Mode = "Edit lien principal"
                        Return
                    End If
            End Select

        ElseIf Genre = "Cercle" Then
            Dim Cr As Cercle = Monter(Géométrie(Rep), Dessin1.Matrice)
            Dim Pm As Coordonnées = Déplace(Où, Dessin1.Matrice)
            Select Case Symbole1.Hva
                Case "A"
                    Symbole1.Position = New Vecteur(Pm.X, Pm.Y, Dessin1.Profondeur)
                    ' The angle follows the radius from the centre to the picked point. Centre
                    ' (0,0) and Pm (3,3) give PI/4, while Pm (0,5) takes the vertical branch and
                    ' gives PI/2.
                    If Pm.X - Cr.Centre.X = 0 Then
                        Symbole1.Orientation = Sign(Pm.Y - Cr.Centre.Y) * PI / 2
                    Else
                        Symbole1.Orientation = Atan((Pm.Y - Cr.Centre.Y) / (Pm.X - Cr.Centre.X))
                    End If
                    EntitésSélectionnées = New Collection
                    Voir(Symbole1)
                    Symbole1.LienPrincipal.Add(Cr, , 2)
                    Mode = "Edit position symbole"
                    Return
                Case "HV"
                    If Not Symbole1.LienRéférent Is Nothing Then
                        If Symbole1.LienRéférent.Count > 1 Then
                            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count = 2) Then
                                Symbole1.LienRéférent.Add(Cr)
                                Symbole1.LienRéférent.Add(Pm)
                                Voir(Géométrie(Rep))
                                Mode = "Edit lien référent"
                                Return
                            End If
                            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count >= 4) And _
                                Cr.Equals(Symbole1.LienRéférent(3)) Then
                                Symbole1.LienRéférent.Remove(4)
                                Symbole1.LienRéférent.Add(Pm, , 4)
                                Dessin1.Refresh()
                                Mode = "Edit lien référent"
                                Return
                            End If
                        End If
                    End If

                    If Not Symbole1.LienPrincipal Is Nothing Then
                        If Symbole1.LienPrincipal.Count > 1 Then
                            If Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count = 2) Then
                                Symbole1.LienPrincipal.Add(Cr)
                                Symbole1.LienPrincipal.Add(Pm)
                                Voir(Géométrie(Rep))
                                Mode = "Edit lien principal"
                                Return
                            End If
                            If Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count >= 4) And _
                                Cr.Equals(Symbole1.LienPrincipal(3)) Then
                                Symbole1.LienPrincipal.Remove(4)
                                Symbole1.LienPrincipal.Add(Pm, , 4)
                                Dessin1.Refresh()
                                Mode = "Edit lien principal"
                                Return
                            End If
                        End If
                    End If
                ' For a circle, "HVA" always builds the active four-item main link, whatever the
                ' picked point.
                Case "HVA"
                    Symbole1.Orientation = 0
                    Symbole1.LienPrincipal = New Collection
                    Symbole1.LienPrincipal.Add(True)
                    Symbole1.LienPrincipal.Add(New Coordonnées(0, 0, 0))
                    Symbole1.LienPrincipal.Add(Cr)
                    Symbole1.LienPrincipal.Add(Pm)
                    Voir(Géométrie(Rep))
                    Mode = "Edit lien principal"
                    Return
            End Select

        Else
            ' No line or circle was found, so the symbol is just moved to the clicked point at the
            ' view depth.
            Symbole1.Position = New Vecteur(H, V, Dessin1.Profondeur)
            Mode = "Edit position symbole"
            EntitésSélectionnées = New Collection
            Voir(Symbole1)
            AfficheInfoBulle("Valier: RETURN")
            ' Reads item 1 of both links without a Nothing check, so both collections must exist
            ' on this path. A link that is active with only two items gets a prompt for its
            ' element.
            If Symbole1.LienRéférent(1) And (Symbole1.LienRéférent.Count = 2) Then
                AfficheInfoBulle("Elément géométrique lié au symbole")
            ElseIf Symbole1.LienPrincipal(1) And (Symbole1.LienPrincipal.Count = 2) Then
                AfficheInfoBulle("Référence")
            End If
        End If
    End Sub
#End Region

#Region "Copier"
    Private Sub MnuCopier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopier.Click
        'Crée une collection d'éléments géométriques à coller dans un autre projet
        MenuInitialise()
        Entités = "Point Droite Cercle Courbe de Bézier Courbe MiCô "
        Mode = "Copier"
        AfficheInfoBulle("Sélectionner un élément géométrique " & vbCr & _
                        "à copier dans un autre projet")
        HelpProvider1.SetHelpKeyword(Me, "Copier")
        Me.ContextMenu = MenuSélectionner
        ' A fresh CopieAcoller container is created and the clipboard is emptied, so each copy
        ' starts without items from an earlier one.
        ElémentsCopiés = New CopieAcoller
        My.Computer.Clipboard.Clear()

        EntitésSélectionnées = New Collection
    End Sub
#End Region

End Class
