' Routes each click on the drawing surface to a construction, edit, style or figure routine picked
' by the current Mode string, and resets that click state. Dessin1 raises Cliqué with the model
' point X, Y, Z and the screen point H, V. The handler copies Dessin1's Dans and Hors, shows a
' wait cursor, dispatches, then restores the default cursor. MenuInitialise clears Mode, the
' picked items, the selections and capture, so the next click starts a fresh command. The zoom
' handler keeps Près in step with the drawing's scale, and Voir adds an entity to the selection
' and repaints it.
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    Private Sub Planche_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Only the release of the Shift key itself clears Shift.
        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then Shift = False
    End Sub

    Private Sub Dessin1_Zoomée(ByVal Rapport As Object) Handles Dessin1.Zoomée
        ' Près is PréciRep divided by the global ratio, so it shrinks as RapportGlobal grows: for
        ' example, 5 / 2 gives 2.5.
        Près = PréciRep / Dessin1.RapportGlobal
    End Sub

    ''' <summary>
    ''' Add is called without a key, so passing the same entity twice leaves it in
    ''' EntitésSélectionnées twice.
    ''' </summary>
    Public Sub Voir(ByVal EntitéGéométrique As Object)
        EntitésSélectionnées.Add(EntitéGéométrique)
        Dessin1.Refresh()
    End Sub

    ''' <summary>
    ''' Under Mono the form's own Refresh does not repaint the picture box inside Dessin1.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Dessin1.Refresh()
    End Sub

    Private Sub Dessin1_Cliqué(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double) Handles Dessin1.Cliqué
        ' When the trial text is set, the Club dialog is shown modally first. If CompteArebours
        ' then reads "intégral", the About menu item is clicked. The click is dispatched below in
        ' either case.
        If CompteArebours = "La période d'essai est terminée" Then
            Club.ShowDialog()
            If CompteArebours = "intégral" Then
                FeuilleMère.MnuAbout.PerformClick()
            End If
        End If

        ' Dans and Hors are copied from Dessin1 before dispatch, so the routines below see the
        ' values as they stood at this click.
        Dans = Dessin1.Dans
        Hors = Dessin1.Hors
        ' If a routine throws, the reset to the default cursor after the Select is skipped.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Mode must match a case string exactly. Any other Mode does nothing, including the empty
        ' string that MenuInitialise sets. Routines called without X, Y, Z, H, V work from earlier
        ' picks or the selection.
        Select Case Mode

            Case "Point: Pointage" : PointPointage(X, Y, Z, H, V)
            Case "Point: Coordonnées" : PointCoordonnées(X, Y, Z, H, V)
            Case "Point: Milieu" : PointMilieu()
            Case "Point: Centre" : PointCentre()
            Case "Point: Extrémité" : PointExtrémité()
            Case "Point: Projection" : PointProjeté()
            Case "Point: Points sur courbe" : LieuDeCourbe()

            Case "Droite: 2 points" : Droite2Points(X, Y, Z, H, V)
            Case "Droite verticale" : DroiteVerticale(X, Y, Z, H, V)
            Case "Droite horizontale" : DroiteHorizontale(X, Y, Z, H, V)
            Case "Droite oblique" : DroiteOblique(X, Y, Z, H, V)
            Case "Droite parallèle" : DroiteParallèle(X, Y, Z, H, V)
            Case "Droite perpendiculaire" : DroitePerpendiculaire(X, Y, Z, H, V)
            Case "Droite bissectrice" : DroiteBissectrice()
            Case "Droite médiatrice" : DroiteMédiatrice()
            Case "Droite tangente" : DroiteTangente(X, Y, Z, H, V)

            Case "Cercle Centre+Point" : CercleCentrePoint(X, Y, Z, H, V)
            Case "Cercle Centre+Rayon" : CercleCentreRayon(X, Y, Z, H, V)
            Case "Cercle Concentrique" : CercleConcentrique(X, Y, Z, H, V)
            Case "Cercle 3 points" : Cercle3points(X, Y, Z, H, V)
            ' This case uses the D1, D2 and D3 fields rather than the click coordinates.
            Case "Cercle tangent 3 Droites" : Cercle3droites(D1, D2, D3)
            Case "Cercle tangent" : CercleTangent2(X, Y, Z, H, V)

            Case "Courbe de Bézier" : CourbeBézierRéseau(X, Y, Z, H, V)
            Case "Courbe MiCô" : CourbeMiCôLieu(X, Y, Z, H, V)
            Case "Courbe parallèle" : CourbeParallèle(X, Y, Z, H, V)
            Case "Conversion en courbe MiCô" : Convertir(X, Y, Z, H, V)

            Case "Voir Réseau de Bézier" : RéseauBézier(X, Y, Z, H, V)
            Case "Voir Lieu de MiCô" : LieuMiCô(X, Y, Z, H, V)
            Case "Tangentes (MiCô)" : TgMiCô(X, Y, Z, H, V)


            Case "Cote" : Cotation(X, Y, Z, H, V)
            Case "Texte" : Ecriture(X, Y, Z, H, V)

            Case "Effacer" : Effacer()
            Case "Rappeler" : Rappeler()
            Case "Supprimer" : Supprimer()
            Case "Origine Vue" : Origine(X, Y, Z, H, V)

            Case "Trait : Fort" : TraitFort()
            Case "Trait : Pointillé" : TraitPointillé()
            Case "Trait : Mixte" : TraitMixte()
            Case "Trait : Fin" : TraitFin()
            Case "Traits de couleur" : TraitCouleur()

            Case "Importer: Projection 3D > 2D" : Importer3D()

            Case "Déplacer" : Déplacer()
            Case "Déplacement Translation" : DéplacementTranslation(X, Y, Z, H, V)
            Case "Déplacement Rotation" : DéplacementRotation(X, Y, Z, H, V)
            Case "Déplacement Symétrie" : DéplacementSymétrie()
            Case "Déplacement Homothétie" : DéplacementHomothétie(X, Y, Z, H, V)
            Case "Déplacement Affinité" : DéplacementAffinité()


            Case "Segmenter" : Segmenter(X, Y, Z, H, V)
            Case "Limiter" : Limiter(X, Y, Z, H, V)
            Case "Raccorder" : Raccorder(X, Y, Z, H, V)

            Case "Editer" : Editer()
            Case "Editer Droite" : EditerDroite(X, Y, Z, H, V)
            Case "Editer Origine Droite" : EditerOrigineDroite(X, Y, Z, H, V)
            Case "Editer Extrémité Droite" : EditerExtrémitéDroite(X, Y, Z, H, V)
            Case "Editer Cercle" : EditerCercle()
            Case "Editer centre" : EditerCentre(X, Y, Z, H, V)
            Case "Editer Origine Cercle" : EditerOrigineCercle(X, Y, Z, H, V)
            Case "Editer Extrémité Cercle" : EditerExtrémitéCercle(X, Y, Z, H, V)
            Case "Editer Courbe MiCô" : EditerCourbeMiCô()
            Case "Remplacer Point Courbe MiCô" : RemplacerPointCourbeMiCo(X, Y, Z, H, V)
            Case "Editer Courbe Bézier" : EditerCourbeBézier()
            Case "Remplacer Point Courbe Bézier" : RemplacerPointCourbeBézier(X, Y, Z, H, V)
            ' Once the text at H, V is replaced, Mode changes so that the next click drags it. The
            ' cote case on the next line does the same.
            Case "Editer texte" : ReplaceTexte(H, V) : Mode = "Glisser/déposer un texte"
            Case "Editer cote" : ReplaceCote(H, V) : Mode = "Glisser/déposer une cote"

            Case "Copier" : Copier()

            ' These four modes share Contourer and leave Mode unchanged.
            Case "Hachures" : Contourer()
            Case "Centre de gravité" : Contourer()
            Case "Zone" : Contourer()
            Case "Symbole" : Symboliser(H, V)
            Case "Interface SVG" : Contourer()

            Case "Assembler une figure" : AssemblerFigure()
            ' The selection is emptied before SélectionnerFigure runs.
            Case "Eclater une figure" : EntitésSélectionnées = New Collection : If SélectionnerFigure() Then Mode = Mode
            Case "Figure à Modifier" : If SélectionnerFigure() Then Mode = "Ajouter/Supprimer"
                ' The single-line If only governs the Mode assignment, so the Refresh and the copy
                ' below run even when SélectionnerFigure returns False.
                Me.Refresh()
                ' GéométrieNouvelle is a new collection holding Géométrie's items in the same
                ' order. Later adds or removals change its membership without changing
                ' Géométrie's.
                GéométrieNouvelle = New Collection
                For Each Objet In Géométrie
                    GéométrieNouvelle.Add(Objet)
                Next
            Case "Ajouter/Supprimer" : AjouterSupprimerFigure()
            Case "Figure à fusionner" : If SélectionnerFigure() Then Mode = "Fusionner figures"
                ' This is the same copy as for "Figure à Modifier", again done whatever
                ' SélectionnerFigure returns, but here without a Refresh.
                GéométrieNouvelle = New Collection
                For Each Objet In Géométrie
                    GéométrieNouvelle.Add(Objet)
                Next
            Case "Fusionner figures" : FusionnerFigures()


            Case "Propriétés" : VoirPropriétés()
        End Select
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Puts the form back into the idle state with no command, no picks and no selection.
    ''' </summary>
    Private Sub MenuInitialise()

        HelpProvider1.HelpNamespace = ChmPath & "\Micosysteme.chm"

        Mode = ""
        ToolTip1.RemoveAll()

        Point1 = Nothing
        Point2 = Nothing
        Point3 = Nothing
        ' The line, circle, Bézier and curve holders are rebuilt rather than set to Nothing, so
        ' they are never Nothing after a reset. The circle spans 0 to 2π.
        Droite1 = New Droite(0, 1)
        Cercle1 = New Cercle(0, 2 * PI)
        Bézier1 = New Bézier(0, 1)
        CourbeLT1 = New CourbeLT(New Collection)
        Cote1 = Nothing
        Texte1 = Nothing
        Zone1 = Nothing
        Elément1 = New Object
        Elément2 = New Object
        EntitésSélectionnées = New Collection
        Sauf = New Collection
        Contour = New Collection
        ' Capture mode on Dessin1 is switched off so it does not carry into the next command.
        Dessin1.ModeCapture = False

        ' If either view flag is set, both end up False.
        If Voir3D Or VoirEffacés Then Voir3D = False : VoirEffacés = False

        ' The overridden Refresh also repaints Dessin1, so the cleared selection disappears from
        ' the drawing.
        Me.Refresh()

    End Sub


End Class
