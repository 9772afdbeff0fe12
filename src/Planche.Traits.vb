' Handlers for the Planche form's menus. They set the shared Mode string, the Entités filter of
' selectable kinds, the help keyword and a tooltip, and they let the user pick colours for the
' current text and dimension objects. A menu click only prepares state. The later pick routines
' (TraitFort…TraitFin, Importer3D) read Entités, call Repère with Où and Près to get the key Rep
' of an element in Géométrie, then restyle or project it and redraw. The selection menu should
' therefore run before the pick routine, or the routine works with whatever filter Entités last
' held.
Imports System.Math

Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    Private n As ModuleGéométrie.Coordonnées

#Region "Menu Texte"
    ''' <summary>
    ''' The dialog opens on the current text colour, or on CouleurParDéfaut while none has been
    ''' chosen yet (Color.Empty). If the chosen colour equals CouleurPapier, the user is warned and
    ''' Texte1 keeps its previous colour.
    ''' </summary>
    Private Sub MnuTexteCouleur_Click(sender As Object, e As EventArgs) Handles MnuTexteCouleur.Click ' Couleur
        AfficheInfoBulle("Editer un texte: Couleur")
        HelpProvider1.SetHelpKeyword(Me, "Couleur (Editer un texte)")
        If Texte1.Couleur.Equals(Color.Empty) Then ColorDialog1.Color = CouleurParDéfaut Else ColorDialog1.Color = Texte1.Couleur
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            ' On vérifie que cette couleur n' est pas totalement invisible sur le fond Blanc
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & Chr(13) & "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
            Else
                ' The colour is stored before the lightness test, so that test only advises. The
                ' sum of (255 - component) is the darkness. For (230,230,230) it is 25*3 = 75 <
                ' 256, so a warning appears. For (128,128,128) it is 127*3 = 381, so no warning
                ' appears.
                Texte1.Couleur = ColorDialog1.Color
                ' On vérifie que cette couleur n' est pas trop claire sur le fond Blanc
                If 255 - Texte1.Couleur.R + 255 - Texte1.Couleur.G + 255 - Texte1.Couleur.B < 256 Then MsgBox("Cette couleur claire n'est pas très adaptée pour un dessin sur fond blanc", MsgBoxStyle.Information, "ATTENTION")
            End If

        End If

    End Sub
#End Region

#Region "Menu Cote"
    ''' <summary>
    ''' Same logic as the text colour handler, applied to Cote1. A colour equal to CouleurPapier is
    ''' refused, and a very light one is kept but reported.
    ''' </summary>
    Private Sub MnuCoteCouleur_Click(sender As Object, e As EventArgs) Handles MnuCoteCouleur.Click ' Couleur
        AfficheInfoBulle("Editer une cote: Couleur")
        HelpProvider1.SetHelpKeyword(Me, "Couleur (Editer une cote)")
        If Cote1.Couleur.Equals(Color.Empty) Then ColorDialog1.Color = CouleurParDéfaut Else ColorDialog1.Color = Cote1.Couleur
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            ' On vérifie que cette couleur n' est pas totalement invisible sur le fond Blanc
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & Chr(13) & "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
            Else
                ' Stored before the darkness sum is checked. For example (250,240,200) gives
                ' 5+15+55 = 75, below 256, so the warning is shown.
                Cote1.Couleur = ColorDialog1.Color
                ' On vérifie que cette couleur n' est pas trop claire sur le fond Blanc
                If 255 - Cote1.Couleur.R + 255 - Cote1.Couleur.G + 255 - Cote1.Couleur.B < 256 Then MsgBox("Cette couleur claire n'est pas très adaptée pour un dessin sur fond blanc", MsgBoxStyle.Information, "ATTENTION")
            End If

        End If

    End Sub
#End Region

#Region "Menu Sélectionner dans"
    Private Sub MnuSélectionnerTousTypes_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerTousTypes.Click ' Tous les types
        ' Entités is a space-separated list of kind names. It starts with all nine kinds. The
        ' Select Case below then narrows it to what the active Mode can act on. A Mode not listed
        ' there (for example "Point: Pointage") keeps the full list.
        Entités = "Point" & " " & _
           "Droite" & " " & _
           "Courbe de Bézier" & " " & _
           "Courbe MiCô" & "  " & _
           "Cercle" & " " & _
           "Cote" & " " & _
           "Texte" & " " & _
           "Zone" & " " & _
           "Symbole"
        ' Each case must match the Mode text exactly, spaces around the colon included. The Trait
        ' modes leave out Point, which TraitFort and its siblings would reject anyway. Déplacer is
        ' the only narrowed mode that adds Zone and Symbole, and Importer keeps Point for
        ' Importer3D.
        Select Case Mode
            Case "Importer: Projection 3D > 2D" : Entités = "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Trait : Fort" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Trait : Pointillé" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Trait : Mixte" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Trait : Fin" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Segmenter" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Limiter" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Raccorder" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Copier" : Entités = " " & "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Déplacer" : Entités = "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & " " & "Cercle" & " " & "Zone" & " " & "Symbole"
            Case "Assembler une figure" : Entités = " " & "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Eclater une figure" : Entités = " " & "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Modifier une figure" : Entités = " " & "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Ajouter/Supprimer" : Entités = " " & "Point" & " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
            Case "Interface SVG" : Entités = " " & "Droite" & " " & "Courbe de Bézier" & " " & "Courbe MiCô" & "  " & "Cercle"
        End Select
        ' Mode is shown first so the tooltip tells which operation the selection applies to.
        AfficheInfoBulle(Mode & vbCr & "Sélectionner tout type d'élément valide")

    End Sub
    ''' <summary>
    ''' Each single-kind handler replaces Entités outright, whatever Mode is, without the narrowing
    ''' above. Choosing points under a Trait mode therefore lets TraitFort hit a point and exit.
    ''' </summary>
    Private Sub MnuSélectionnerPoints_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerPoints.Click ' Points
        Entités = "Point"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "sélectionner parmi les points")

    End Sub
    Private Sub MnuSélectionnerDroites_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerDroites.Click ' Droites
        Entités = "Droite"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les droites")

    End Sub
    Private Sub MnuSélectionnerCercles_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerCercles.Click ' Cercles
        Entités = "Cercle"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les cercles")

    End Sub
    Private Sub MnuSélectionnerCourbes_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerCourbes.Click ' Courbes
        ' Both curve kinds are offered together, so one pick can land on either type of curve.
        Entités = "Courbe de Bézier" & " " & _
           "Courbe MiCô"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les courbes")

    End Sub
    Private Sub MnuSélectionnerCotes_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerCotes.Click ' Cotes
        Entités = "Cote"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les cotes")

    End Sub
    Private Sub MnuSélectionnerTextes_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerTextes.Click ' Textes
        Entités = "Texte"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les textes")

    End Sub
    Private Sub MnuSélectionnerZone_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerZone.Click ' Zone
        Entités = "Zone"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les zones")

    End Sub
    Private Sub MnuSélectionnerSymbole_Click(sender As Object, e As EventArgs) Handles MnuSélectionnerSymbole.Click
        Entités = "Symbole"
        AfficheInfoBulle(Mode & " " & "(sélectif)" & vbCr & "Sélectionner parmi les symboles")

    End Sub
#End Region

    ''' <summary>
    ''' With InfoBulle off, RemoveAll clears every tooltip of ToolTip1, including text set earlier,
    ''' rather than just skipping the new one. The tooltip is attached to the drawing picture box,
    ''' not to the form.
    ''' </summary>
    Private Sub AfficheInfoBulle(ByVal Texte As String)

        If InfoBulle Then
            ToolTip1.SetToolTip(Dessin1.PictureBox1, Texte)
        Else
            ToolTip1.RemoveAll()
        End If

    End Sub

    ''' <summary>
    ''' The view is shifted only when Defpoint returns True. H and V are scaled by EchDessin into
    ''' the centring values; for example, H = 2 with EchDessin = 10 adds 20 to CentrageH. V is
    ''' subtracted while H is added. H0 and V0 must be recomputed from the new centring through
    ''' EchEcran and Zoom before Encadrement and Refresh, or the display keeps the old offset.
    ''' </summary>
    Private Sub Origine(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)

        If Defpoint(X, Y, Z, H, V) Then
            Dessin1.CentrageH = Dessin1.CentrageH + H * Dessin1.EchDessin
            Dessin1.CentrageV = Dessin1.CentrageV - V * Dessin1.EchDessin
            Dessin1.H0 = Dessin1.CentrageH * Dessin1.EchEcran * Dessin1.Zoom
            Dessin1.V0 = Dessin1.CentrageV * Dessin1.EchEcran * Dessin1.Zoom
            Dessin1.Encadrement()
            Refresh()
        End If

    End Sub

#Region "Point"

    ''' <summary>
    ''' Each point menu sets only Mode, the help keyword and the tooltip. The point itself is built
    ''' later, by code that dispatches on these exact Mode strings.
    ''' </summary>
    Private Sub MnuPointPointage_Click(sender As Object, e As EventArgs) Handles MnuPointPointage.Click ' Pointage
        Mode = "Point: Pointage"
        HelpProvider1.SetHelpKeyword(Me, "Point pointage (2D)")
        AfficheInfoBulle("Pointer dans la vue" & vbCr & "SHIFT = numérique")

    End Sub
    Private Sub MnuCréationPointCoordonnées_Click(sender As Object, e As EventArgs) Handles MnuCréationPointCoordonnées.Click ' Coordonnées
        Mode = "Point: Coordonnées"
        HelpProvider1.SetHelpKeyword(Me, "Point coordonnées numériques (2D)")
        ' Unlike the other point menus, this one calls PointCoordonnées at once with all five
        ' values at zero instead of waiting for a click.
        PointCoordonnées(0, 0, 0, 0, 0)
        AfficheInfoBulle("Pointer dans la vue")

    End Sub
    Private Sub MnuPointMilieu_Click(sender As Object, e As EventArgs) Handles MnuPointMilieu.Click ' Milieu
        Mode = "Point: Milieu"
        HelpProvider1.SetHelpKeyword(Me, "Point milieu (2D)")
        AfficheInfoBulle("Point milieu :" & vbCr & "sélectionner un segment de droite")

    End Sub
    Private Sub MnuPointCentre_Click(sender As Object, e As EventArgs) Handles MnuPointCentre.Click ' Centre
        Mode = "Point: Centre"
        HelpProvider1.SetHelpKeyword(Me, "Point de centre d' un cercle (2D)")
        AfficheInfoBulle("Point de centre :" & vbCr & "Sélectionner un cercle")

    End Sub
    Private Sub MnuPointExtrémité_Click(sender As Object, e As EventArgs) Handles MnuPointExtrémité.Click ' Extrémité
        Mode = "Point: Extrémité"
        HelpProvider1.SetHelpKeyword(Me, "Point extrémité (2D)")
        AfficheInfoBulle("Point d' extrémité :" & vbCr & "Sélectionner une droite, un arc ou une courbe ")

    End Sub
    Private Sub MnuPointProjection_Click(sender As Object, e As EventArgs) Handles MnuPointProjection.Click ' Projection
        Mode = "Point: Projection"
        HelpProvider1.SetHelpKeyword(Me, "Point projeté")
        AfficheInfoBulle("Point projeté : Sélectionner un point, " & vbCr & "et l'élément sur lequel on souhaite le projeter ")

    End Sub

#End Region

#Region "Trait"

    ''' <summary>
    ''' Choix starts as the Entités filter. After Repère, the code reads it as the kind that was
    ''' hit: "Point" exits, "Rien" changes nothing, and any other kind is restyled with a continuous
    ''' line of width EpaisseurTraitFort.
    ''' </summary>
    Private Sub TraitFort()

        Dim Choix As String = Entités
        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        Select Case Choix
            Case "Point" : Exit Sub
            Case "Rien"
                ' Rien         
            Case Else
                ' Objet is late-bound, so .Style and .Largeur are resolved at run time. Every kind
                ' that can reach this branch must expose both members, which is why Point exits
                ' earlier.
                Dim Objet As Object = Géométrie.Item(Rep)
                With Objet
                    .Style = StyleContinu
                    .Largeur = EpaisseurTraitFort
                End With
                ' The modified object is removed and added back with Rep as the third argument of
                ' Add. PetitPoucet runs only after such a change, while Refresh runs in every
                ' case, including "Rien".
                Géométrie.Remove(Rep)
                Géométrie.Add(Objet, , Rep, )
                PetitPoucet()
        End Select
        Refresh()
    End Sub
    ''' <summary>
    ''' Same flow as TraitFort, but with StylePointillé and the medium width EpaisseurTraitMoyen.
    ''' </summary>
    Private Sub TraitPointillé()

        Dim Choix As String = Entités
        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        Select Case Choix
            Case "Point" : Exit Sub
            Case "Rien"
                ' Rien
            Case Else
                Dim Objet As Object = Géométrie.Item(Rep)
                With Objet
                    .Style = StylePointillé
                    .Largeur = EpaisseurTraitMoyen
                End With
                Géométrie.Remove(Rep)
                Géométrie.Add(Objet, , Rep, )
                PetitPoucet()
        End Select
        Refresh()
    End Sub
    ''' <summary>
    ''' Same flow as TraitFort, but with StyleMixte and the fine width EpaisseurTraitFin.
    ''' </summary>
    Private Sub TraitMixte()

        Dim Choix As String = Entités
        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        Select Case Choix
            Case "Point" : Exit Sub
            Case "Rien"
                ' Rien
            Case Else
                Dim Objet As Object = Géométrie.Item(Rep)
                With Objet
                    .Style = StyleMixte
                    .Largeur = EpaisseurTraitFin
                End With
                Géométrie.Remove(Rep)
                Géométrie.Add(Objet, , Rep, )
                PetitPoucet()
        End Select
        Refresh()
    End Sub
    ''' <summary>
    ''' Same flow as TraitFort. The style stays StyleContinu, but the width is the literal 1 rather
    ''' than a width constant.
    ''' </summary>
    Private Sub TraitFin()

        Dim Choix As String = Entités
        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        Select Case Choix
            Case "Point" : Exit Sub
            Case "Rien"
                ' Rien
            Case Else
                Dim Objet As Object = Géométrie.Item(Rep)
                With Objet
                    .Style = StyleContinu
                    .Largeur = 1
                End With
                Géométrie.Remove(Rep)
                Géométrie.Add(Objet, , Rep, )
                PetitPoucet()
        End Select
        Refresh()
    End Sub

#End Region

#Region "Importer3D"

    ''' <summary>
    ''' Picks an element with Hors instead of Dans and projects it. A picked element with Lien &gt;
    ''' 0 brings its whole figure: one new figure is created, and each object whose LienFigure
    ''' equals that Lien is projected into it. Otherwise only the picked element is projected, with
    ''' 0 as the figure.
    ''' </summary>
    Private Sub Importer3D()

        Dim Objet As Object
        Dim Sommet As Point3D, Trace As Droite, Bord As Cercle, Surface As CourbeLT, Forme As Bézier

        Dim Choix As String = Entités
        Rep = Repère(Choix, Où, Près, Nothing, Hors)
        If Choix = "Rien" Then Exit Sub ' inutile de continuer

        ' The dispatch compares the full runtime type name, such as
        ' "Vallevo.ModuleGéométrie+Droite". Renaming the namespace, module or type makes no case
        ' match, so nothing is projected, yet Refresh and PetitPoucet still run.
        Select Case Géométrie(Rep).GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D"
                Sommet = CType(Géométrie.Item(Rep), Point3D)
                If Sommet.Lien > 0 Then
                    ' FigureCourante is created before the loop so that every matching object
                    ' lands in the same new figure, not one figure per object.
                    FigureCourante = NouvelleFigure(Géométrie)
                    For Each Objet In Géométrie
                        If LienFigure(Objet) = Sommet.Lien Then Projeter(Objet, FigureCourante)
                    Next
                Else
                    ' Géométrie(Rep) uses the default indexer, the same element as
                    ' Géométrie.Item(Rep).
                    Projeter(Géométrie(Rep), 0)
                End If

            Case "Vallevo.ModuleGéométrie+Bézier"
                Forme = CType(Géométrie.Item(Rep), Bézier)
                If Forme.Lien > 0 Then
                    FigureCourante = NouvelleFigure(Géométrie)
                    For Each Objet In Géométrie
                        If LienFigure(Objet) = Forme.Lien Then Projeter(Objet, FigureCourante)
                    Next
                Else
                    Projeter(Géométrie(Rep), 0)
                End If

            Case "Vallevo.ModuleGéométrie+CourbeLT"
                Surface = CType(Géométrie.Item(Rep), CourbeLT)
                If Surface.Lien > 0 Then
                    FigureCourante = NouvelleFigure(Géométrie)
                    For Each Objet In Géométrie
                        If LienFigure(Objet) = Surface.Lien Then Projeter(Objet, FigureCourante)
                    Next
                Else
                    Projeter(Géométrie(Rep), 0)
                End If

            Case "Vallevo.ModuleGéométrie+Droite"
                Trace = CType(Géométrie.Item(Rep), Droite)

                If Trace.Lien > 0 Then
                    FigureCourante = NouvelleFigure(Géométrie)
                    For Each Objet In Géométrie
                        If LienFigure(Objet) = Trace.Lien Then Projeter(Objet, FigureCourante)
                    Next
                Else
                    Projeter(Géométrie(Rep), 0)
                End If

            Case "Vallevo.ModuleGéométrie+Cercle"
                Bord = CType(Géométrie.Item(Rep), Cercle)
                If Bord.Lien > 0 Then
                    FigureCourante = NouvelleFigure(Géométrie)
                    For Each Objet In Géométrie
                        If LienFigure(Objet) = Bord.Lien Then Projeter(Objet, FigureCourante)
                    Next
                Else
                    Projeter(Géométrie(Rep), 0)
                End If

        End Select

        ' Reached whenever something was hit, since "Rien" exits earlier. A hit on a type outside
        ' these five cases still refreshes and calls PetitPoucet, without projecting anything.
        Refresh()
        PetitPoucet()

    End Sub
#End Region

End Class
