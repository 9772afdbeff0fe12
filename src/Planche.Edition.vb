' Editing commands of the Planche form: rebuilding the list of erased items that lie in the
' current working plane, deleting an entity or a whole figure, toggling display options, choosing
' line style and colour, and the sheet menu (format, scale, title, origin, rotation). Most menu
' handlers only set Mode, the context menu and a tooltip; the actual change happens later in
' Supprimer or TraitCouleur, which find the item under the cursor with Repère. Effacés holds
' 1-based positions in Géométrie, so it is rebuilt by ListeEffacés after removals shift those
' positions. Scale, format and rotation changes update Dessin1's matrix or ratio and then redraw.
Imports Vallevo.ModuleGéométrie
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "Métier"

    'pour les menus contextuels
#End Region

#Region "Attributs pour l'édition sur ce dessin"
    'couleur de tracé

#End Region

#Region "Liste des levés effacés"
    ''' <summary>
    ''' Rebuilds Effacés from scratch with only invisible items. Geometric items are moved by
    ''' Dessin1.Matrice and kept only if they lie on the plane Z = Profondeur within 1e-6.
    ''' Annotations (Cote, Texte, Zone, Symbole) are kept when their Tag equals this form's Tag,
    ''' whatever their depth.
    ''' </summary>
    Public Sub ListeEffacés()
        ' La liste "Effacés" comprend les IDs de tous les objets de
        ' Géométrie qui ont été effacés ("Visible = False")

        'Objectif : constituer une pile des objets invisibles dans un dessin
        'Intérêt : traitement rapide lors de la discrimination des objets en 3D (algorithme du peintre)

        On Error Resume Next

        ' A new collection drops positions that older removals in Géométrie have made stale.
        Effacés = New Collection

        For J As Integer = 1 To Géométrie.Count
            If Not Géométrie(J).Visible Then
                ' Dispatch uses the full type name, with "+" for a type nested in ModuleGéométrie,
                ' so renaming a type or namespace makes its items silently fall through every
                ' case.
                Select Case Géométrie(J).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        Dim Pt0 As ModuleGéométrie.Coordonnées = CType(Géométrie(J).Coor, Coordonnées)
                        'on déplace l'objet
                        Dim A As ModuleGéométrie.Coordonnées
                        ' The point is compared in view coordinates: with Profondeur 10, A.Z =
                        ' 10.0000004 is kept and A.Z = 10.00001 is rejected.
                        A = ModuleGéométrie.Déplace(Pt0, Me.Dessin1.Matrice)
                        'à quel plan appartient l'objet ?
                        If Math.Abs(A.Z - Me.Dessin1.Profondeur) <= 0.000001 Then
                            Effacés.Add(J)
                        End If
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Pt0 As ModuleGéométrie.Coordonnées = CType(Géométrie(J).Pt0, Coordonnées)
                        Dim A As ModuleGéométrie.Coordonnées
                        A = ModuleGéométrie.Déplace(Pt0, Me.Dessin1.Matrice)
                        Dim Pt1 As ModuleGéométrie.Coordonnées = CType(Géométrie(J).Pt1, Coordonnées)
                        Dim B As ModuleGéométrie.Coordonnées
                        B = ModuleGéométrie.Déplace(Pt1, Me.Dessin1.Matrice)
                        ' A line belongs to the plane only if both transformed endpoints lie on
                        ' it; one endpoint off the plane excludes it.
                        If Math.Abs(A.Z - Me.Dessin1.Profondeur) <= 0.000001 And Math.Abs(B.Z - Me.Dessin1.Profondeur) <= 0.000001 Then
                            Effacés.Add(J)
                        End If
                    Case "Vallevo.ModuleGéométrie+Cercle"

                        ' A circle needs its centre on the plane and its own orientation aligned
                        ' with the view.
                        Dim Pt0 As ModuleGéométrie.Coordonnées = CType(Géométrie(J).Centre.Coor, Coordonnées)
                        Dim A As ModuleGéométrie.Coordonnées
                        A = ModuleGéométrie.Déplace(Pt0, Me.Dessin1.Matrice)
                        If Math.Abs(A.Z - Me.Dessin1.Profondeur) <= 0.000001 Then
                            Dim V1(2, 2) As Double
                            ' The (2,2) entry of the circle matrix times the view matrix must be
                            ' ±1 within 1e-6, so a circle centred on the plane but tilted against
                            ' it is left out.
                            ModuleGéométrie.ProdMat(V1, Géométrie(J).Matrice, Me.Dessin1.Matrice)
                            If Math.Abs(Math.Abs(V1(2, 2)) - 1) <= 0.000001 Then
                                Effacés.Add(J)
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Bézier"

                        Dim Pt0 As ModuleGéométrie.Coordonnées
                        'On suppose d'abord que l'objet appartient au plan de travail
                        'dès qu'un point du réseau de contrôle n'appartient pas au plan de travail h, nous en déduisons
                        'que la courbe de Bézier ne lui est pas dans son ensemble parallèle.
                        'Ainsi nous pouvons rejeter en dehors de la collection la figure
                        'si tous les points du réseau sont dans le plan h, nous pouvons ranger l'objet dans la collection
                        Dim Appartient As Boolean
                        With CType(Géométrie(J), ModuleGéométrie.Bézier)
                            Appartient = True
                            ' The loop does not stop at the first control point off the plane; it
                            ' only clears Appartient, and the result is the same.
                            For Each Pt0 In .Réseau
                                'on déplace l'objet
                                Pt0 = ModuleGéométrie.Déplace(Pt0, Me.Dessin1.Matrice)
                                If Math.Abs(Pt0.Z - Me.Dessin1.Profondeur) > 0.000001 Then _
                                    Appartient = False

                            Next
                            If Appartient Then Effacés.Add(J)

                        End With

                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim Appartient As Boolean
                        With CType(Géométrie(J), ModuleGéométrie.CourbeLT)
                            Appartient = True
                            Dim A As ModuleGéométrie.Coordonnées
                            ' Same all-points rule as for Bézier, applied to every point of Lieu.
                            For Each A In .Lieu
                                A = ModuleGéométrie.Déplace(A, Me.Dessin1.Matrice)
                                If Math.Abs(A.Z - Me.Dessin1.Profondeur) > 0.000001 Then _
                                    Appartient = False
                            Next
                            If Appartient Then Effacés.Add(J)
                        End With

                    Case "Vallevo.ModuleGéométrie+Cote"
                        ' Annotations are tied to a drawing by Tag rather than by geometry.
                        If Géométrie(J).Tag = Me.Tag Then Effacés.Add(J)
                    Case "Vallevo.ModuleGéométrie+Texte"
                        If Géométrie(J).Tag = Me.Tag Then Effacés.Add(J)
                    Case "Vallevo.ModuleGéométrie+Zone"
                        If Géométrie(J).Tag = Me.Tag Then Effacés.Add(J)
                    Case "Vallevo.ModuleGéométrie+Symbole"
                        If Géométrie(J).Tag = Me.Tag Then Effacés.Add(J)

                End Select

            End If
        Next J
    End Sub
#End Region

#Region "Suppression d'une entité"
    ''' <summary>
    ''' Only enters deletion mode; the removal itself is done by Supprimer.
    ''' </summary>
    Private Sub MnuAffichageSupprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageSupprimer.Click
        Mode = "Supprimer"
        Me.ContextMenu = Me.MenuSélectionner
        'On passe en mode "TraceEffacés" pour qu'au rafraichissement
        'du dessin, apparaissent en pointillés, les éléments qui
        'ont été effacés
        If Not VoirEffacés Then VoirEffacés = True : Refresh()
        AfficheInfoBulle("Sélectionner l'élément à Supprimer")
        Me.HelpProvider1.SetHelpKeyword(Me, "Supprimer (dessin 2D)")
    End Sub

    Private Sub Supprimer()
        Dim i As Integer
        'On mets à jour la variable 'Entites' en fonction du positionnement
        'du Curseur.
        'REPèRE est une fonction semblante à StyloPointer
        Dim Entités As String = Me.Entités
        ' Passing Effacés makes the search run over erased items only; Entités is a local copy and
        ' comes back as "Rien" when nothing is near the cursor.
        Rep = Repère(Entités, Où, Près, Sauf, Effacés)
        If Entités = "Rien" Then
            Me.Dessin1.Refresh()
            ' When nothing is under the cursor, the zone last clicked is used instead, but only if
            ' zones are selectable and that zone is invisible.
            If IZoneCliquée = 0 Then Exit Sub
            If InStr(Me.Entités, "Zone") And Géométrie(IZoneCliquée).Visible = False Then
                Entités = "Zone" : Rep = IZoneCliquée
            Else
                Exit Sub
            End If
        End If

        Dim ItemTraité As Object
        ItemTraité = Géométrie(Rep)
        ' LienFigure gives the figure the item belongs to; a positive value deletes every member
        ' of that figure, otherwise only the picked item goes.
        FigureCourante = LienFigure((ItemTraité))

        If FigureCourante > 0 Then

            ' Removal shifts later items down, so i is stepped back after each removal to examine
            ' the item that moved into slot i. With [Point link 5, Droite link 5, Cercle link 2]
            ' and figure 5: both linked items are removed at i = 1, then the circle at i = 1 stays
            ' and i = Count ends the loop. Only points, lines, circles, Bézier curves and CourbeLT
            ' items are removed here.
            Do
                i = i + 1
                Dim Effacé As Object
                Effacé = Géométrie(i)
                If Effacé.GetType.ToString = "Vallevo.ModuleGéométrie+Point3D" Then
                    Point1 = CType(Effacé, ModuleGéométrie.Point3D)
                    If Point1.Lien = FigureCourante Then
                        Géométrie.Remove(i)
                        i = i - 1
                    End If
                    Point1 = Nothing
                ElseIf Effacé.GetType.ToString = "Vallevo.ModuleGéométrie+Droite" Then
                    Droite1 = CType(Géométrie(i), ModuleGéométrie.Droite)
                    If Droite1.Lien = FigureCourante Then
                        Géométrie.Remove(i)
                        i = i - 1
                    End If
                    Droite1 = Nothing

                ElseIf Effacé.GetType.ToString = "Vallevo.ModuleGéométrie+Cercle" Then
                    Cercle1 = CType(Géométrie(i), ModuleGéométrie.Cercle)
                    If Cercle1.Lien = FigureCourante Then
                        Géométrie.Remove(i)
                        i = i - 1
                    End If
                    Cercle1 = Nothing
                ElseIf Effacé.GetType.ToString = "Vallevo.ModuleGéométrie+Bézier" Then
                    Bézier1 = CType(Géométrie(i), ModuleGéométrie.Bézier)
                    If Bézier1.Lien = FigureCourante Then
                        Géométrie.Remove(i)
                        i = i - 1
                    End If
                    Bézier1 = Nothing
                ElseIf Effacé.GetType.ToString = "Vallevo.ModuleGéométrie+CourbeLT" Then
                    CourbeLT1 = CType(Géométrie(i), ModuleGéométrie.CourbeLT)
                    If CourbeLT1.Lien = FigureCourante Then
                        Géométrie.Remove(i)
                        i = i - 1
                    End If
                    CourbeLT1 = Nothing

                End If

            Loop Until i = Géométrie.Count
        Else
            'S'il n'y a qu'une seule entité sélectionnée:
            '--------------------------------------------
            Géométrie.Remove(Rep)

        End If
        ' ListeEffacés must run after removal because the positions stored in Effacés are now off
        ' by the number of removed items.
        PetitPoucet()
        Me.Refresh()
        ListeEffacés()
    End Sub
#End Region

#Region "Options d'affichage (menu 'Affichage' en Planche comme en Dessin)"
    'affichage des éléments unitaires effacés
    Private Sub MnuAffichageEffacés_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageEffacés.Click
        ' Each display toggle flips its flag and redraws the whole form so the new setting takes
        ' effect.
        VoirEffacés = Not VoirEffacés
        Me.Refresh()
        Me.HelpProvider1.SetHelpKeyword(Me, "Tracer les éléménts effacés (dessin 2D)")
    End Sub
    'affichage des objets 3D et 2D
    Private Sub MnuAffichage3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichage3D.Click
        Voir3D = Not Voir3D
        Me.Refresh()
        Me.HelpProvider1.SetHelpKeyword(Me, "Voir les éléments 3D dans un dessin 2D")
    End Sub
    'affichage des info-bulles
    Private Sub MnuAffichageInfoBulle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageInfoBulle.Click
        InfoBulle = Not InfoBulle
        Me.Refresh()
        Me.HelpProvider1.SetHelpKeyword(Me, "Info-bulles (dessin 2D)")
    End Sub
#End Region

#Region "Toutes sortes de traits : naturel, fins, forts, pointillés, couleur"
    ''' <summary>
    ''' The four line-style handlers differ only in Mode and tooltip; the style is applied to the
    ''' item picked afterwards.
    ''' </summary>
    Private Sub MnuTraitsForts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTraitsForts.Click
        Mode = "Trait : Fort"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("Nature de trait : FORT" & Chr(13) _
        & "Sélectionner une droite, un cercle," & Chr(13) _
        & "ou une courbe")
    End Sub

    Private Sub MnuTraitsPointillés_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTraitsPointillés.Click
        Mode = "Trait : Pointillé"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("Nature de trait : POINTILLE" & Chr(13) _
        & "Sélectionner une droite, un cercle," & Chr(13) _
        & "ou une courbe")
    End Sub
    Private Sub MnuTraitsMixtes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTraitsMixtes.Click
        Mode = "Trait : Mixte"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("Nature de trait : MIXTE" & Chr(13) _
        & "Sélectionner une droite, un cercle," & Chr(13) _
        & "ou une courbe")
    End Sub
    Private Sub MnuTraitsFins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTraitsFins.Click
        Mode = "Trait : Fin"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("Nature de trait : FIN" & Chr(13) _
        & "Sélectionner une droite, un cercle," & Chr(13) _
        & "ou une courbe")
    End Sub
#End Region

#Region "Couleur des éléments"
    Private Sub MnuTraitCouleur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTraitCouleur.Click
        AfficheInfoBulle("Couleur")
        ColorDialog1.Color = CouleurParDéfaut
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            ' The paper colour is refused and the handler leaves before entering colour mode.
            If ColorDialog1.Color.Equals(CouleurPapier) Then
                MsgBox("Il n'est pas judicieux d'utiliser cette couleur" & Chr(13) _
                                & "C'est la couleur du fond", MsgBoxStyle.Information, "ATTENTION")
                Exit Sub
            Else
                CouleurParDéfaut = ColorDialog1.Color
                ' Lightness test on the summed complements: (200,220,240) gives 55+35+15 = 105 <
                ' 256 and warns; (100,100,100) gives 465 and does not. A light colour is still
                ' kept after the warning.
                If 255 - ColorDialog1.Color.R + (255 - ColorDialog1.Color.G) + (255 - ColorDialog1.Color.B) < 256 Then MsgBox("Cette couleur claire n'est pas très adaptée pour un dessin sur fond blanc", MsgBoxStyle.Information, "ATTENTION")
            End If
        End If

        ' Reached also when the dialog is cancelled, so colour mode starts with the previous
        ' default colour.
        Mode = "Traits de couleur"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("Couleur" & Chr(13) _
        & "Sélectionner un élément")
        ' Limits which entity kinds Repère may return while in colour mode.
        Entités = " Point Droite Courbe de Bézier Courbe MiCô  Cercle Texte"

    End Sub
    ''' <summary>
    ''' Recolours the item under the cursor, searching among Dans rather than Effacés.
    ''' </summary>
    Private Sub TraitCouleur()
        Dim ItemTraité As Object
        Dim Entités As String = Me.Entités
        'On mets à jour la variable 'Entites' en fonction du positionnement
        'du Curseur.
        'REPèRE est une fonction semblante à StyloPointer
        Rep = Repère(Entités, Où, Près, Sauf, Dans)
        If Entités = "Rien" Then Exit Sub

        ItemTraité = Géométrie(Rep)
        ItemTraité.Couleur = CouleurParDéfaut

        ' The item is removed and put back at the same position so indices held elsewhere stay
        ' valid. With Count 5 and Rep 5, Count drops to 4 and 5 > 4, so it is appended; with Rep 2
        ' it is inserted before the item now at 2.
        Géométrie.Remove(Rep)
        If Rep > Géométrie.Count Then
            Géométrie.Add(ItemTraité)
        Else
            Géométrie.Add(ItemTraité, , Rep)
        End If

        PetitPoucet()
        Me.Refresh()
    End Sub

#End Region

    Private Sub MnuPlanche_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPlanche.Select
        MenuInitialise()
        Me.ContextMenu = Nothing
        ' The 3D entry is enabled only when Dessin1.Hors holds at least one item.
        If Dessin1.Hors.Count = 0 Then
            MnuPlanche3D.Enabled = False
        Else
            MnuPlanche3D.Enabled = True
        End If

        AfficheInfoBulle("Définition de la vue" & Chr(13) _
        & "et du format de dessin")

        Me.HelpProvider1.SetHelpKeyword(Me, "Planche")
        CopieMenu(MnuPlanche, sender)
    End Sub
    Private Sub MnuPlancheFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheFormat.Click
        Me.HelpProvider1.SetHelpKeyword(Me, "Format")
        Dim Setup As New EditeurFormat()
        Setup.Aide("Format")
        Me.ContextMenu = Nothing
        Setup.initialisation(Me.Dessin1)
        If Setup.ShowDialog() = DialogResult.OK Then
            ' A zero width or height means nothing was entered, and the layout is left unchanged.
            If Setup.Largeur = 0 Or Setup.hauteur = 0 Then Exit Sub 'rien n'a saisi
            ' A landscape format docks the toolbar on top with the drawing below it; portrait
            ' docks it on the left with the drawing to its right, each filling the rest of the
            ' client area.
            If Setup.Largeur > Setup.hauteur Then
                BarreOutils.Dock = DockStyle.Top

                Me.Dessin1.Top = BarreOutils.Height
                Me.Dessin1.Height = Me.ClientSize.Height - BarreOutils.Height
                Me.Dessin1.Left = 0
                Me.Dessin1.Width = Me.ClientSize.Width

            Else
                BarreOutils.Dock = DockStyle.Left

                Me.Dessin1.Top = 0
                Me.Dessin1.Height = Me.ClientSize.Height
                Me.Dessin1.Left = BarreOutils.Width
                Me.Dessin1.Width = Me.ClientSize.Width - BarreOutils.Width

            End If

            Dessin1.Reformater(Setup.Largeur, Setup.hauteur)
            ' The pick tolerance Près is PréciRep expressed in drawing units: with PréciRep 5 and
            ' RapportGlobal 2, Près is 2.5.
            Près = PréciRep / Me.Dessin1.RapportGlobal
        End If
        Setup.Dispose()
        Me.Refresh()
    End Sub

    Private Sub MnuPlancheEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheEchelle.Click
        Me.HelpProvider1.SetHelpKeyword(Me, "Echelle")
        Dim Setup As New EditeurEchelle()
        Setup.Aide("Echelle")
        Me.ContextMenu = Nothing
        Setup.Initialisation(Me.Dessin1.EchDessin)
        ' The scale is updated only on OK, but the ratio, tolerance and framing below are
        ' recomputed in every case.
        If Setup.ShowDialog() = DialogResult.OK Then Me.Dessin1.EchDessin = Setup.Echelle
        Setup.Dispose()
        'recalculer le rapport global et la précision entre le réel et
        'le numérique
        Me.Dessin1.RapportGlobal = Me.Dessin1.EchDessin * Me.Dessin1.EchEcran * Me.Dessin1.Zoom
        Près = PréciRep / Me.Dessin1.RapportGlobal
        'on adapte la vue "Figuratif"
        Me.Dessin1.Encadrement()
        Me.Refresh()
        Setup.Dispose()
    End Sub

    Private Sub MnuPlancheTitre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheTitre.Click
        Me.HelpProvider1.SetHelpKeyword(Me, "Titre")
        Me.ContextMenu = Nothing
        'TITRE est une fonction de dessin
        Me.Text = UCase(InputBox("Titre du dessin", "TITRE", Me.Dessin1.Titre))
        ' Each double quote becomes two apostrophes before the title is stored in Dessin1.Titre.
        Me.Text = Me.Text.Replace("""", "''")
        Me.Dessin1.Titre = Me.Text
        Me.Refresh()
    End Sub

    Private Sub MnuPlancheOrigine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheOrigine.Click
        ' Only sets the mode; the origin is placed when the user clicks in the drawing.
        Mode = "Origine Vue"
        Me.ContextMenu = Nothing
        AfficheInfoBulle("Origine de la vue :" & Chr(13) _
                        & "Position du référentiel dans le dessin")
        Me.HelpProvider1.SetHelpKeyword(Me, "Origine")
    End Sub


    ''' <summary>
    ''' Rotates the view of the sheet by changing Dessin1.Matrice; refused when any Cote, Texte,
    ''' Zone or Symbole carries this form's Tag.
    ''' </summary>
    Private Sub MPlancheRotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MPlancheRotation.Click
        Dim AvecAnnotations As Boolean = False
        Me.HelpProvider1.SetHelpKeyword(Me, "Rotation planche")
        'Pivoter une planche (Cotes absentes)

        Me.ContextMenu = Nothing
        ' N'a pas de sens pour un dessin ayant des cotes
        For Each Cet In Géométrie
            Select Case Cet.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Cote"
                    Dim Obj As ModuleGéométrie.Cote = CType(Cet, Cote)
                    If Obj.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Texte"
                    Dim Obj As ModuleGéométrie.Texte = CType(Cet, Texte)
                    If Obj.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Zone"
                    Dim Obj As ModuleGéométrie.Zone = CType(Cet, Zone)
                    If Obj.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Symbole"
                    Dim Obj As ModuleGéométrie.Symbole = CType(Cet, Symbole)
                    If Obj.Tag = Me.Tag Then AvecAnnotations = True
            End Select
        Next
        If AvecAnnotations Then
            MsgBox("On ne peut pas pivoter un dessin s'il contient des cotes, textes, symboles ou zones", MsgBoxStyle.Information, "ATTENTION")
        Else
            Dim ProdMat(2, 2) As Double
            Dim EditeurAngle = New Vallevo.EditeurAngle
            EditeurAngle.Text = "ANGLE"
            ' The angle editor opens with a quarter turn as default.
            EditeurAngle.Nombre = Math.PI / 2
            If EditeurAngle.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' The entered angle is negated before building a rotation about Z: for π/2, Angle1
                ' = -π/2, giving rows (0, 1, 0), (-1, 0, 0), (0, 0, 1).
                Angle1 = -EditeurAngle.Nombre
                Dim Rot(2, 2) As Double
                Rot(0, 0) = Math.Cos(Angle1) : Rot(0, 1) = -Math.Sin(Angle1)
                Rot(1, 0) = Math.Sin(Angle1) : Rot(1, 1) = Math.Cos(Angle1)
                Rot(2, 2) = 1
                ' The rotation multiplies the current view matrix on the right, so successive
                ' rotations accumulate.
                ModuleGéométrie.ProdMat(ProdMat, Me.Dessin1.Matrice, Rot)
                Me.Dessin1.Matrice = ProdMat

                ' Encadrement reframes the drawing for the new orientation before it is redrawn.
                Me.Dessin1.Encadrement()
                Me.Refresh()
            End If
            EditeurAngle.Dispose()
        End If
    End Sub


End Class
