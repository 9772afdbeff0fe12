' Handles the 2D drawing toolbar and the commands that build points on the Planche form. A toolbar
' click only prepares the form: it sets Mode, the context menu, the tooltip and the help keyword.
' Each point routine gets its geometry from Repère or Defpoint, or reads coordinates from
' EditeurHV. It then appends the resulting Point3D to the shared Géométrie collection and calls
' PetitPoucet and Refresh. Form-level fields such as Point1, Droite1, Cercle1, Rep, Où and Sauf
' carry picks between calls, and PointProjeté uses their Visible flags to remember what has
' already been chosen.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "


#End Region

    Private Sub BarreOutils_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles BarreOutils.ButtonClick
        ' Clearing the menu first means a cancelled symbol catalogue or an unmatched Tag leaves no
        ' stale context menu from the previous mode; the 2D output is forced at the same time.
        ContextMenu = Nothing 'Pour que les menus contextuels n'interférent pas.
        Voir3D = False 'La sortie 2D
        MenuInitialise()
        ' The button's Tag, not its caption, selects the mode; an unknown Tag falls through with
        ' only the resets above applied.
        Select Case CStr(e.Button.Tag)
            Case "POINT"
                Mode = "Point: Pointage"
                ContextMenu = MenuPoint
                AfficheInfoBulle("Pointer dans la vue" & vbCr & "SHIFT = numérique")
                HelpProvider1.SetHelpKeyword(Me, "Bouton POINT (2D)")
            Case "DROITE"
                Mode = "Droite: 2 points"
                ContextMenu = MenuDroite
                AfficheInfoBulle("Droite: 2 Points")
                HelpProvider1.SetHelpKeyword(Me, "Bouton DROITE (2D)")
            Case "CERCLE"
                Mode = "Cercle Centre+Point"
                ContextMenu = MenuCercle
                AfficheInfoBulle("Cercle: centre et point de la circonférence")
                HelpProvider1.SetHelpKeyword(Me, "Bouton CERCLE (2D)")
            Case "COURBE"
                Mode = "Courbe MiCô"
                ContextMenu = MenuCourbe
                AfficheInfoBulle("Courbe MiCôSurf : Lieu des points de passage")
                HelpProvider1.SetHelpKeyword(Me, "Bouton COURBE (2D)")
            Case "COTE"
                Mode = "Cote"
                ContextMenu = MenuCotes
                AfficheInfoBulle("Cote: Sélectionner les éléments à coter")
                HelpProvider1.SetHelpKeyword(Me, "Bouton COTE (2D)")
            Case "TEXTE"
                ' Only this case also sets the help keyword on the parent form Fmère, besides this
                ' form.
                Fmère.HelpProvider1.SetHelpKeyword(Fmère, "Bouton TEXTE (2D)")
                Mode = "Texte" 'Chaine de caractères.
                ' The prompt is pre-filled with the last string written, so writing the same text
                ' again needs only OK.
                Chaine = InputBox("Chaine de caractères à écrire", "TEXTE", Texte1.Chaine)
                If Majuscule Then Texte1.Chaine = UCase(Chaine) Else Texte1.Chaine = Chaine
                ' Each double quote becomes two single quotes, so an input of 12" is stored as
                ' 12''.
                Texte1.Chaine = Texte1.Chaine.Replace(ControlChars.Quote, "''") 'Deux quotes pour un.
                ContextMenu = MenuTexte ' = Menu contextuel texte
                AfficheInfoBulle("Position du texte à écrire")
                HelpProvider1.SetHelpKeyword(Me, "Bouton TEXTE (2D)")
            Case "ZONE"
                Mode = "Zone"
                ContextMenu = MenuZone
                AfficheInfoBulle("Zone: Sélectionner les éléments du contour")
                HelpProvider1.SetHelpKeyword(Me, "Bouton ZONE (2D)")
                ' Entités lists, separated by spaces, the kinds of entity that may form the zone
                ' outline.
                Entités = " Droite Cercle Courbe de Bézier Courbe MiCô "
            Case "SYMBOLE"
                Dim CatSymb As New CatalogueSymbole 'Catalogue des symboles
                ContextMenu = Nothing
                ' Mode, menu and help change only when a symbol is chosen with OK; otherwise the
                ' form keeps the previous Mode and has no context menu.
                If CatSymb.ShowDialog = DialogResult.OK Then
                    Mode = "Symbole"
                    ContextMenu = MenuSymbole
                    AfficheInfoBulle("Symbole: position")
                    ' Help for symbols comes from Normalisation.chm under ChmPath, keyed by the
                    ' selected symbol's name.
                    HelpProvider1.HelpNamespace = ChmPath & "\Normalisation.chm"
                    HelpProvider1.SetHelpKeyword(Me, Symbole1.Nom)
                End If
                CatSymb.Dispose()
        End Select

    End Sub


#Region "Déclarations Globales"

#End Region


#Region "Geste puis Coordonnées puis numériques affichée"

    Private Sub PointPointage(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim i As Integer, Det As Boolean

        'Ecarter les Points pré-sélectionnés.
        For i = 1 To Géométrie.Count
            ' Comparing the full runtime type name picks out exactly the Point3D items; indices
            ' run from 1 as the Collection requires.
            If Géométrie.Item(i).GetType.ToString = "Vallevo.ModuleGéométrie+Point3D" Then
                Sauf.Add(i)
            End If
        Next
        ' The new Point3D is built from X, Y and Z only when Defpoint returns True, with the
        ' existing points listed in Sauf.
        Det = Defpoint(X, Y, Z, H, V)
        If Det Then 'Ajout unité à Géométrie
            Géométrie.Add(New Point3D(X, Y, Z))
            EntitésSélectionnées = New Collection
            Refresh()
            PetitPoucet()
        End If
        ' Sauf is emptied whether or not a point was added, so the list of existing points applies
        ' to this call only.
        Sauf = New Collection
    End Sub

    Private Sub PointCoordonnées(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)

        Dim Éditeur As New EditeurHV 'Editeur de coordonnées
        Éditeur.Aide("Point coordonnées numériques (2D)")
        Éditeur.PositionHorizontale = H
        Éditeur.PositionVerticale = V
        Éditeur.Echelle = Dessin1.EchDessin
        Éditeur.Matrice = Dessin1.Matrice
        Éditeur.Profondeur = Dessin1.Profondeur
        ' Nothing is added if the editor is cancelled, and the editor is disposed in both cases.
        If Éditeur.ShowDialog = Windows.Forms.DialogResult.OK Then
            H = Éditeur.PositionHorizontale
            V = Éditeur.PositionVerticale
            ' The edited H and V, together with the drawing depth, form view coordinates that
            ' Replace maps through the drawing matrix to a 3D point.
            Point1 = New Point3D(Replace(New Coordonnées(H, V, Dessin1.Profondeur), Dessin1.Matrice, Nothing))
            Géométrie.Add(Point1)
            Point1 = Nothing
            PetitPoucet()
            Refresh()
        End If
        Éditeur.Dispose()
    End Sub

#End Region

#Region "Intersection coordonnées nulles puis repère"

    Private Sub PointMilieu()
        Dim NomVar As String
        NomVar = "Droite"
        ' Repère receives the acceptable kinds in NomVar, and the code reads NomVar back to learn
        ' which kind was picked; Rep is the index of that entity in Géométrie.
        Rep = Repère(NomVar, Où, Près, Nothing, Dans)
        If NomVar = "Droite" Then
            Droite1 = Géométrie(Rep)
            Point1 = Nothing
            Point1.Couleur = CouleurParDéfaut
            Point1.Visible = True
            ' Each coordinate of the midpoint is averaged separately: an origin (0, 0, 0) and an
            ' extremity (4, 2, 6) give (2, 1, 3).
            Point1.X = (Droite1.Origine.X + Droite1.Extrémité.X) / 2
            Point1.Y = (Droite1.Origine.Y + Droite1.Extrémité.Y) / 2
            Point1.Z = (Droite1.Origine.Z + Droite1.Extrémité.Z) / 2
            Géométrie.Add(Point1)
            PetitPoucet()
            Refresh()
            Droite1 = New Droite(0, 1)
            Point1 = Nothing
        End If
    End Sub

    Private Sub PointCentre()
        Dim NomVar As String
        NomVar = "Cercle Centre"
        Rep = Repère(NomVar, Où, Près, Nothing, Dans)
        ' A picked circle yields its centre, while a picked Centre uses the position Où as Repère
        ' left it.
        If NomVar = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            Point1 = Cercle1.Centre
            Géométrie.Add(Point1)
            PetitPoucet()
            Refresh()
            Point1 = Nothing
        ElseIf NomVar = "Centre" Then
            Point1 = New Point3D(Où)
            Géométrie.Add(Point1)
            PetitPoucet()
            Refresh()
            Point1 = Nothing
        End If
    End Sub

    Private Sub PointExtrémité()
        Dim NomVar As String
        NomVar = "Origine Extrémité"
        Rep = Repère(NomVar, Où, Près, Nothing, Dans)
        ' Either end of a line yields a point at Où, with the default colour and made visible.
        If NomVar = "Origine" Or NomVar = "Extrémité" Then
            Point1 = New Point3D(Où)
            Point1.Couleur = CouleurParDéfaut
            Point1.Visible = True
            Géométrie.Add(Point1)
            PetitPoucet()
            Refresh()
            Point1 = Nothing
        End If
    End Sub

#End Region

#Region "Projection puis repère"

    Private Sub PointProjeté()
        'Projection du point sur une entité.
        Dim NomVar As String = ""
        ' The Visible flags of Point1 and the entity fields record what has already been chosen.
        ' The command therefore takes two calls, one for the point and one for the entity, in
        ' either order.
        If Point1.Visible = False Then NomVar = "Point"
        If (Droite1.Visible = False) And (Cercle1.Visible = False) And (CourbeLT1.Visible = False) And (Bézier1.Visible = False) Then
            NomVar &= "Droite Cercle Courbe MiCô Courbe de Bézier "
        End If
        Rep = Repère(NomVar, Où, Près, Nothing, Dans)
        If NomVar = "Point" Then
            Point1 = Géométrie(Rep)
            Point1.Visible = True
            Voir(Point1)
        ElseIf NomVar = "Droite" Then
            Droite1 = Géométrie(Rep)
            Droite1.Visible = True
            ' An entity picked first is highlighted; one picked after the point is not, since the
            ' projection follows at once.
            If Point1.Visible = False Then Voir(Droite1)
        ElseIf NomVar = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            Cercle1.Visible = True
            If Point1.Visible = False Then Voir(Cercle1)
        ElseIf NomVar = "Courbe MiCô" Then
            CourbeLT1 = Géométrie(Rep)
            CourbeLT1.Visible = True
            If Point1.Visible = False Then Voir(CourbeLT1)
        ElseIf NomVar = "Courbe de Bézier" Then
            Bézier1 = Géométrie(Rep)
            Bézier1.Visible = True
            If Point1.Visible = False Then Voir(Bézier1)
        End If
        'Construction du projeté
        If Point1.Visible Then
            If Droite1.Visible Then
                ' ProjectPtDrt gives the projection of the point's coordinates onto the picked
                ' line.
                Point2 = New Point3D(ProjectPtDrt(Point1.Coor, Droite1))
                Géométrie.Add(Point2)
                PetitPoucet()
                Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Droite1 = Nothing
            End If
            If Cercle1.Visible Then
                ' The circle's default member turns the point into a parameter, and PointAlpha
                ' returns the circle point at that parameter.
                Point2 = New Point3D(Cercle1.PointAlpha(Cercle1(Point1.Coor)))
                Géométrie.Add(Point2)
                PetitPoucet()
                Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Cercle1 = Nothing
            End If
            If CourbeLT1.Visible Then
                ' ProjPoint on the MiCô curve returns the projection used as the new point.
                Point2 = New Point3D(CourbeLT1.ProjPoint(Point1.Coor))
                Géométrie.Add(Point2)
                PetitPoucet()
                Refresh()
                Point1 = Nothing
                Point2 = Nothing
                CourbeLT1 = Nothing
            End If
            If Bézier1.Visible Then
                ' Upoint finds the curve parameter for the point, and PointU evaluates the Bézier
                ' curve at that parameter.
                Point2 = New Point3D(Bézier1.PointU(Bézier1.Upoint(Point1.Coor)))
                Géométrie.Add(Point2)
                PetitPoucet()
                Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Bézier1 = Nothing
            End If
        End If
    End Sub

#End Region

End Class
