' Menu handlers and action routines for the four-view 3D form's display, move, copy and paste
' commands. Each menu click only sets the shared Mode string, the tooltip prompt, the help keyword
' and the context menu. The action routines Effacer, Rappeler, Supprimer and Copier then pick one
' element with Repère, limited to the index lists Dans (visible) or Effacés (hidden), which
' Activated rebuilds from Géométrie. Hiding or showing an element takes it out of Géométrie and
' puts it back at the same position. Automatic framing bounds the visible elements, widens that
' box into Espace and then runs Initialiser, which resets the four view matrices and calls
' Cadrage.
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal


Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    'un objet géométrique sélectionné exemple : une droite

    Private Sub QuatreVues_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim I As Integer

        ' Clearing Mode whenever the form regains focus drops any half-finished action started
        ' before it lost focus.
        Mode = ""
        Dans = New Collection
        Effacés = New Collection

        ' Géométrie is a 1-based VB Collection, so the lists hold positions from 1 to Count. Each
        ' position goes into exactly one list, Dans if visible and Effacés if not.
        For I = 1 To Géométrie.Count
            If Géométrie(I).Visible Then
                Dans.Add(I)
            Else
                Effacés.Add(I)
            End If
        Next I
    End Sub

    Private Sub QuatreVues_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Mode = ""
    End Sub

    Private Sub MnuAffichage_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichage.Select
        MenuInitialise()
        ' Entités is the space-separated list of element kinds that the action routines pass to
        ' Repère. Because every selection routine reads it, each menu must set it before an action
        ' runs.
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Surface Bézier Surface MiCô Cercle Plan"
        AfficheInfoBulle("")
        HelpProvider1.SetHelpKeyword(Me, "Affichage 3D")
        Me.ContextMenu = Nothing
        ' Effacer is offered only when something is visible. Rappeler and Supprimer are offered
        ' only when hidden elements exist, because both pick from Effacés.
        If Dans.Count = 0 Then
            MnuAffichageEffacer.Enabled = False
        Else
            MnuAffichageEffacer.Enabled = True
        End If
        If Effacés.Count = 0 Then
            MnuAffichageRappeler.Enabled = False
            MnuAffichageSupprimer.Enabled = False
        Else
            MnuAffichageRappeler.Enabled = True
            MnuAffichageSupprimer.Enabled = True
        End If
        If InfoBulle = True Then
            MnuAffichageInfoBulle.Checked = True
        Else
            MnuAffichageInfoBulle.Checked = False
        End If
        CopieMenu(MnuAffichage, sender)
    End Sub

    Private Sub MnuAffichageEffacer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageEffacer.Click
        Mode = "Effacer"
        HelpProvider1.SetHelpKeyword(Me, "Effacer (affichage 3D)")
        AfficheInfoBulle("EFFACER:" & Chr(13) & "Sélectionner les éléments à effacer")
        Me.ContextMenu = MenuEffacer
        ' VoirEffacés is False for Effacer and True for Rappeler and Supprimer, and it is set
        ' before Refresh so the redraw uses the new value.
        VoirEffacés = False
        Me.Refresh()
    End Sub

    Private Sub Effacer()
        Dim t As String
        t = Entités
        ' t starts as the Entités list and is compared with "Rien" after the call. The pick counts
        ' only when Repère leaves something else in t, and the search is limited to the positions
        ' in Dans.
        Rep = Repère(t, Où, Près, Nothing, Dans)

        If t <> "Rien" Then
            ' O is late-bound, so Visible is set through the runtime object.
            Dim O As Object = Géométrie(Rep)
            Géométrie.Remove(Rep)
            O.Visible = False
            ' Rep is passed as Collection.Add's Before argument, which puts the object back at its
            ' former position so the other elements keep their places.
            Géométrie.Add(O, , Rep)
        End If

        Me.Refresh()
        PetitPoucet()
    End Sub

    Private Sub MnuAffichageRappeler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageRappeler.Click
        Mode = "Rappeler"
        HelpProvider1.SetHelpKeyword(Me, "Rappeler (affichage 3D)")
        AfficheInfoBulle("RAPPELER:" & Chr(13) & "Sélectionner les éléments à rappeler")
        Me.ContextMenu = MenuEffacer
        VoirEffacés = True
        Me.Refresh()
    End Sub

    Private Sub Rappeler()
        Dim t As String
        t = Entités
        ' Works like Effacer in reverse: it searches Effacés and sets Visible to True before
        ' reinserting at the same position.
        Rep = Repère(t, Où, Près, Nothing, Effacés)
        If t <> "Rien" Then
            Dim O As Object = Géométrie(Rep)
            Géométrie.Remove(Rep)
            O.Visible = True
            Géométrie.Add(O, , Rep)
        End If
        Me.Refresh()
        PetitPoucet()
    End Sub

    Private Sub MnuAffichageSupprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageSupprimer.Click
        Mode = "Supprimer"
        HelpProvider1.SetHelpKeyword(Me, "Supprimer (affichage 3D)")
        AfficheInfoBulle("SUPPRIMER:" & Chr(13) & "Sélectionner les éléments à supprimer")
        Me.ContextMenu = MenuEffacer
        VoirEffacés = True
        Me.Refresh()
    End Sub

    Private Sub Supprimer()
        Dim t As String
        t = Entités
        Rep = Repère(t, Où, Près, Nothing, Effacés)
        If t <> "Rien" Then
            ' Unlike Effacer and Rappeler, nothing is added back, so the element is gone and every
            ' later element moves down one position. Only hidden elements (Effacés) can be picked
            ' here.
            Géométrie.Remove(Rep)
        End If
        Me.Refresh()
        PetitPoucet()
    End Sub

    Private Sub MnuAffichageRecadrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageRecadrer.Click
        Mode = "Recadrer"
        AfficheInfoBulle("RECADRER:" & Chr(13) & "Positionner le croisement des vues")
        Me.ContextMenu = Nothing
    End Sub

    Private Sub SélectionnerCadre()
        ' Recadrer is the action behind the "Recadrer" mode set by the menu click above.
        Recadrer()
    End Sub

    Private Sub MnuAffichageAutomatique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageAutomatique.Click
        ' With these start values, the first coordinate seen on each axis replaces both its
        ' minimum and its maximum.
        Dim XMIN As Double = 100000000
        Dim XMAX As Double = -100000000
        Dim YMIN As Double = 100000000
        Dim YMAX As Double = -100000000
        Dim ZMIN As Double = 100000000
        Dim ZMAX As Double = -100000000

        If Géométrie.Count = 0 Then
            MsgBox("L'espace de travail ne peut être calculé car il n'y a pas d'élément géométrique", vbInformation, "ESPACE DE TRAVAIL")
            Exit Sub
        End If
        Dim I As Integer
        For I = 1 To Géométrie.Count
            If Géométrie(I).Visible Then
                ' The switch is on the full runtime type name, where '+' marks types nested in
                ' ModuleGéométrie. Element types not listed add nothing to the box.
                Select Case Géométrie(I).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        Dim P As Point3D = Géométrie(I)
                        If P.X < XMIN Then XMIN = P.X
                        If P.X > XMAX Then XMAX = P.X
                        If P.Y < YMIN Then YMIN = P.Y
                        If P.Y > YMAX Then YMAX = P.Y
                        If P.Z < ZMIN Then ZMIN = P.Z
                        If P.Z > ZMAX Then ZMAX = P.Z

                    Case "Vallevo.ModuleGéométrie+Droite"
                        ' A Droite is bounded only by its Origine and Extrémité.
                        Dim D As Droite = Géométrie(I)
                        If D.Origine.X < XMIN Then XMIN = D.Origine.X
                        If D.Origine.X > XMAX Then XMAX = D.Origine.X
                        If D.Origine.Y < YMIN Then YMIN = D.Origine.Y
                        If D.Origine.Y > YMAX Then YMAX = D.Origine.Y
                        If D.Origine.Z < ZMIN Then ZMIN = D.Origine.Z
                        If D.Origine.Z > ZMAX Then ZMAX = D.Origine.Z
                        If D.Extrémité.X < XMIN Then XMIN = D.Extrémité.X
                        If D.Extrémité.X > XMAX Then XMAX = D.Extrémité.X
                        If D.Extrémité.Y < YMIN Then YMIN = D.Extrémité.Y
                        If D.Extrémité.Y > YMAX Then YMAX = D.Extrémité.Y
                        If D.Extrémité.Z < ZMIN Then ZMIN = D.Extrémité.Z
                        If D.Extrémité.Z > ZMAX Then ZMAX = D.Extrémité.Z

                    Case "Vallevo.ModuleGéométrie+Cercle"
                        ' Circles, curves and surfaces are bounded by the points in their Points,
                        ' Lieu or Trame collections, so the box covers only those points.
                        Dim C As Cercle = Géométrie(I)
                        Dim P As Coordonnées
                        For Each P In C.Points
                            If P.X < XMIN Then XMIN = P.X
                            If P.X > XMAX Then XMAX = P.X
                            If P.Y < YMIN Then YMIN = P.Y
                            If P.Y > YMAX Then YMAX = P.Y
                            If P.Z < ZMIN Then ZMIN = P.Z
                            If P.Z > ZMAX Then ZMAX = P.Z
                        Next P

                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim Z As Bézier = Géométrie(I)
                        Dim P As Coordonnées
                        For Each P In Z.Lieu
                            If P.X < XMIN Then XMIN = P.X
                            If P.X > XMAX Then XMAX = P.X
                            If P.Y < YMIN Then YMIN = P.Y
                            If P.Y > YMAX Then YMAX = P.Y
                            If P.Z < ZMIN Then ZMIN = P.Z
                            If P.Z > ZMAX Then ZMAX = P.Z
                        Next P

                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim M As CourbeLT = Géométrie(I)
                        Dim P As Coordonnées
                        For Each P In M.Points
                            If P.X < XMIN Then XMIN = P.X
                            If P.X > XMAX Then XMAX = P.X
                            If P.Y < YMIN Then YMIN = P.Y
                            If P.Y > YMAX Then YMAX = P.Y
                            If P.Z < ZMIN Then ZMIN = P.Z
                            If P.Z > ZMAX Then ZMAX = P.Z
                        Next P

                    Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                        Dim SZ As SurfaceBézier = Géométrie(I)
                        Dim P As Coordonnées
                        For Each P In SZ.Trame
                            If P.X < XMIN Then XMIN = P.X
                            If P.X > XMAX Then XMAX = P.X
                            If P.Y < YMIN Then YMIN = P.Y
                            If P.Y > YMAX Then YMAX = P.Y
                            If P.Z < ZMIN Then ZMIN = P.Z
                            If P.Z > ZMAX Then ZMAX = P.Z
                        Next P

                    Case "Vallevo.ModuleGéométrie+Surface"
                        Dim S As Surface = Géométrie(I)
                        For Each P As ModuleGéométrie.Coordonnées In S.Trame
                            If P.X < XMIN Then XMIN = P.X
                            If P.X > XMAX Then XMAX = P.X
                            If P.Y < YMIN Then YMIN = P.Y
                            If P.Y > YMAX Then YMAX = P.Y
                            If P.Z < ZMIN Then ZMIN = P.Z
                            If P.Z > ZMAX Then ZMAX = P.Z
                        Next P
                End Select
            End If
        Next I
        ' All three extents must be positive. A flat set, such as all Z equal, fails here. So does
        ' a set with no visible bounded element, where each extent stays at -200000000.
        If (XMAX - XMIN) > 0 And (YMAX - YMIN) > 0 And (ZMAX - ZMIN) > 0 Then
            ' Each bound moves 10% of its own size away from zero. XMIN = -50 gives -50*(1+0.1) =
            ' -55, XMIN = 20 gives 18, and XMAX = 80 gives 88. A bound of exactly 0 has Sign 0 and
            ' gets no margin.
            Espace.Xmini = XMIN * (1 - 0.1 * Math.Sign(XMIN))
            Espace.Xmaxi = XMAX * (1 + 0.1 * Math.Sign(XMAX))
            Espace.Ymini = YMIN * (1 - 0.1 * Math.Sign(YMIN))
            Espace.Ymaxi = YMAX * (1 + 0.1 * Math.Sign(YMAX))
            Espace.Zmini = ZMIN * (1 - 0.1 * Math.Sign(ZMIN))
            Espace.Zmaxi = ZMAX * (1 + 0.1 * Math.Sign(ZMAX))
            ' Runs the Initialiser handler, which resets the view matrices and calls Cadrage with
            ' the new Espace.
            MnuAffichageInitialiser.PerformClick()
        Else
            MsgBox("Les éléments géométriques de ce projet ne permettent pas de définir l'espace 3D", vbInformation, "ESPACE 3D")
        End If

    End Sub

    ''' <summary>
    ''' The cursor position, in client coordinates, becomes the corner where the four views meet.
    ''' VueF sits top-left, VueG to its right, VueD below it and VueP bottom-right. With a client
    ''' area of 800x600, a 30-pixel BarreOutils, VueF.Top at 30 and the cursor at (300,250): VueF is
    ''' 300x220, VueD starts at 250 with height 600-30-220 = 350, and VueG starts at 300 with width
    ''' 500.
    ''' </summary>
    Private Sub Recadrer()
        VueF.Width = Me.PointToClient(Cursor.Position).X
        VueF.Height = Me.PointToClient(Cursor.Position).Y - VueF.Top
        VueD.Top = VueF.Top + VueF.Height
        VueD.Width = VueF.Width
        ' The toolbar height is subtracted so that VueD and VueP end exactly at the bottom of the
        ' client area.
        VueD.Height = Me.ClientSize.Height - BarreOutils.Height - VueF.Height
        VueG.Left = VueF.Width
        VueG.Width = Me.ClientSize.Width - VueF.Width
        VueG.Height = VueF.Height
        VueP.Top = VueD.Top
        VueP.Left = VueG.Left
        VueP.Width = VueG.Width
        VueP.Height = VueD.Height
        VueFocalisée()
        Me.Refresh()
    End Sub

    Private Sub MnuAffichageInfoBulle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageInfoBulle.Click
        HelpProvider1.SetHelpKeyword(Me, "Info-bulles (affichage)")
        ' Turning tooltips off also removes the ones already set on ToolTip1.
        InfoBulle = Not (InfoBulle)
        If InfoBulle = False Then
            ToolTip1.RemoveAll()
        Else
            AfficheInfoBulle("Info-bulles visibles")
        End If
    End Sub

    Private Sub MnuDepTranslation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepTranslation.Click
        ' These move commands only set Mode, the prompt and the help keyword. No geometry changes
        ' when they are clicked.
        Mode = "Déplacement Translation"
        AfficheInfoBulle("Sélectionner le départ et arrivée de la translation")
        HelpProvider1.SetHelpKeyword(Me, "Translation 3D")
    End Sub

    Private Sub MnuDepRotation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepRotation.Click
        Mode = "Déplacement Rotation"
        AfficheInfoBulle("Sélectionner l'axe")
        HelpProvider1.SetHelpKeyword(Me, "Rotation 3D")
    End Sub

    Private Sub MnuDepSymétrie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepSymétrie.Click
        Mode = "Déplacement Symétrie"
        AfficheInfoBulle("Sélectionner le plan de symétrie")
        HelpProvider1.SetHelpKeyword(Me, "Symétrie 3D")
    End Sub

    Private Sub MnuDepBalancement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepBalancement.Click
        Mode = "Déplacement Balancement"
        AfficheInfoBulle("Sélectionner 3 points de départ" & Chr(13) & "et 3 points d'arrivée")
        HelpProvider1.SetHelpKeyword(Me, "Balancement 3D")
    End Sub

    Private Sub MnuDepHomothétie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepHomothétie.Click
        Mode = "Déplacement Homothétie"
        AfficheInfoBulle("Sélectionner un point de centre" & Chr(13) & "et taper la valeur du rapport")
        HelpProvider1.SetHelpKeyword(Me, "Homothétie 3D")
    End Sub

    Private Sub MnuDepAffinité_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepAffinité.Click
        Mode = "Déplacement Affinité"
        AfficheInfoBulle("Sélectionner un plan ou une droite" & Chr(13) & "et taper la valeur du rapport")
        HelpProvider1.SetHelpKeyword(Me, "Affinité (3D)")
    End Sub

    Private Sub MnuDepSuite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepSuite.Click
        Mode = "Déplacer"
        AfficheInfoBulle("")
        HelpProvider1.SetHelpKeyword(Me, "Suite de déplacements")
        DéplacementSuite()
    End Sub

    Private Sub MnuDepActiver_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepActiver.Click
        Mode = "Déplacer"
        AfficheInfoBulle("")
        HelpProvider1.SetHelpKeyword(Me, "activer un déplacement")
        DéplacementDéfini()
    End Sub

    Private Sub MnuDepInverse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepInverse.Click
        Mode = "Déplacer"
        HelpProvider1.SetHelpKeyword(Me, "Déplacement inverse")
        DéplacementInverse()
        ' The prompt is built after DéplacementInverse, so it shows the Déplacement1.Nom left by
        ' that call.
        AfficheInfoBulle("Sélectionner l'élément à déplacer" & Chr(13) & Déplacement1.Nom)
    End Sub

    Private Sub MnuDepCopie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDepCopie.Click
        ' Copie is a toggle. MnuDep_Select labels this item with the opposite of the current
        ' state.
        Copie = Not (Copie)
        If Copie Then
            AfficheInfoBulle(Déplacement1.Nom & " avec copie")
        Else
            AfficheInfoBulle(Déplacement1.Nom & " sans copie")
        End If

        Mode = "Déplacer"
    End Sub

    Private Sub MnuDep_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDep.Select
        HelpProvider1.SetHelpKeyword(Me, "Déplacer 3D")
        MenuInitialise()
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Surface Bézier Surface MiCô Cercle Plan"
        Me.ContextMenu = MenuEffacer
        ' Move mode starts only if at least one move is defined; otherwise Mode is cleared.
        If Déplacements.Count > 0 Then
            Mode = "Déplacer"
            MnuDepInverse.Enabled = True
        Else
            Mode = ""
            MnuDepInverse.Enabled = False
        End If
        ' Even when moves exist, Inverse stays disabled if the current move is a Symétrie, because
        ' this check runs after the one above.
        If Déplacement1.Typ = "Symétrie" Then MnuDepInverse.Enabled = False

        ' Activer and Suite need at least two defined moves.
        If Déplacements.Count > 1 Then
            MnuDepActiver.Enabled = True
            MnuDepSuite.Enabled = True
        Else
            MnuDepActiver.Enabled = False
            MnuDepSuite.Enabled = False
        End If
        If Copie Then
            MnuDepCopie.Text = "Sans copie"
        Else
            MnuDepCopie.Text = "Avec copie"
        End If
        If Déplacements.Count = 0 Then
            AfficheInfoBulle("Pas de déplacement défini" & Chr(13) & "Définir un déplacement")
        Else
            AfficheInfoBulle("Sélectionner l'élément à déplacer" & Chr(13) & Déplacement1.Nom)
        End If
        CopieMenu(MnuDep, sender)
    End Sub

    Private Sub MnuEditer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEditer.Click
        MenuInitialise()
        Mode = "Editer"
        AfficheInfoBulle("Sélectionner un élément géométrique à modifier" & Chr(13) & "Droite Cercle Courbe")
        HelpProvider1.SetHelpKeyword(Me, "Menu Editer (3D)")
        Me.ContextMenu = Nothing
    End Sub

    Private Sub MnuCopier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCopier.Click
        MenuInitialise()
        ' Copy accepts fewer element kinds than display: surfaces are not listed.
        Entités = "Point Droite Cercle Courbe de Bézier Courbe MiCô Plan "
        Mode = "Copier"
        AfficheInfoBulle("Sélectionner un élément géométrique " & Chr(13) & "à copier dans un autre projet")
        HelpProvider1.SetHelpKeyword(Me, "Copier (3D)")
        Me.ContextMenu = MenuEffacer
        ' Each time copy mode starts, it gets a fresh container and selection collection.
        ElémentsCopiés = New CopieAcoller
        EntitésSélectionnées = New Collection
    End Sub

    Private Sub Copier()
        Dim t As String
        t = Entités
        ' Sauf is excluded from the search and each pick is added to it, so the same element
        ' cannot be copied twice in one session.
        Rep = Repère(t, Où, Près, Sauf, Dans)
        If t = "Rien" Then Exit Sub
        Voir(Géométrie(Rep))
        Sauf.Add(Rep)
        ElémentsCopiés.Sélectionné = Géométrie(Rep)
        ' The whole container is put back on the clipboard after every pick, under the custom
        ' format name "CopieAcoller".
        My.Computer.Clipboard.SetData("CopieAcoller", ElémentsCopiés)
    End Sub

    Private Sub MnuColler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuColler.Click
        HelpProvider1.SetHelpKeyword(Me, "Coller (3D)")
        AfficheInfoBulle("")
        Dim ElémentsCollés As New CopieAcoller
        If My.Computer.Clipboard.ContainsData("CopieAcoller") Then
            ElémentsCollés = My.Computer.Clipboard.GetData("CopieAcoller")
            ' Pasting is refused when the container's Créateur equals this project's Fmère.Racine.
            ' The message explains this as the source and target project names being identical.
            If ElémentsCollés.Créateur <> Fmère.Racine Then
                Dim I As Integer
                ' Items 1 to Taille are added to the end of Géométrie, so existing positions do
                ' not change.
                For I = 1 To ElémentsCollés.Taille
                    Géométrie.Add(ElémentsCollés.Item(I))
                Next I
                Me.Refresh()
                PetitPoucet()
                ' The clipboard is cleared after a successful paste, so a second paste reports
                ' that nothing is copied.
                My.Computer.Clipboard.Clear()
            Else
                MsgBox("Les éléments géométriques copiés ne peuvent être collés dans ce projet" & Chr(13) & _
                    "car le nom du projet source est identique au nom du projet cible ", vbInformation, "Collage refusé")

            End If
        Else
            MsgBox("Il n'y a pas d'élément géométrique copié", vbInformation, "Coller")
        End If
        Me.Refresh()
    End Sub

    Private Sub MnuAffichageInitialiser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAffichageInitialiser.Click
        ' All four matrices are orthonormal, and VueD is the identity. In VueP, for example, the
        ' first two rows (-√2/2,-1/2,1/2) and (√2/2,-1/2,1/2) have a dot product of -1/2+1/4+1/4 =
        ' 0.
        VueF.Matrice(0, 0) = 1
        VueF.Matrice(0, 1) = 0
        VueF.Matrice(0, 2) = 0
        VueF.Matrice(1, 0) = 0
        VueF.Matrice(1, 1) = 0
        VueF.Matrice(1, 2) = -1
        VueF.Matrice(2, 0) = 0
        VueF.Matrice(2, 1) = 1
        VueF.Matrice(2, 2) = 0

        VueG.Matrice(0, 0) = 0
        VueG.Matrice(0, 1) = 0
        VueG.Matrice(0, 2) = -1
        VueG.Matrice(1, 0) = -1
        VueG.Matrice(1, 1) = 0
        VueG.Matrice(1, 2) = 0
        VueG.Matrice(2, 0) = 0
        VueG.Matrice(2, 1) = 1
        VueG.Matrice(2, 2) = 0

        VueD.Matrice(0, 0) = 1
        VueD.Matrice(0, 1) = 0
        VueD.Matrice(0, 2) = 0
        VueD.Matrice(1, 0) = 0
        VueD.Matrice(1, 1) = 1
        VueD.Matrice(1, 2) = 0
        VueD.Matrice(2, 0) = 0
        VueD.Matrice(2, 1) = 0
        VueD.Matrice(2, 2) = 1

        VueP.Matrice(0, 0) = -Math.Sqrt(2) / 2
        VueP.Matrice(0, 1) = -1 / 2
        VueP.Matrice(0, 2) = 1 / 2
        VueP.Matrice(1, 0) = Math.Sqrt(2) / 2
        VueP.Matrice(1, 1) = -1 / 2
        VueP.Matrice(1, 2) = 1 / 2
        VueP.Matrice(2, 0) = 0
        VueP.Matrice(2, 1) = Math.Sqrt(2) / 2
        VueP.Matrice(2, 2) = Math.Sqrt(2) / 2

        ' Cadrage runs after the matrices are reset, so the framing uses the new orientations.
        Cadrage()
        Me.Refresh()
    End Sub

    Private Sub MnuCourbeContour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCourbeContour.Click
        ' Both surface-curve commands only set Mode and the prompt, and they leave Entités as the
        ' previous menu set it.
        Mode = "contour surface"
        AfficheInfoBulle("Contour: " & Chr(13) & "Sélectionner une surface")
        HelpProvider1.SetHelpKeyword(Me, "Contours (3D)")
    End Sub

    Private Sub MnuCourbesGénératrices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCourbesGénératrices.Click
        Mode = "génératrices surface"
        AfficheInfoBulle("Génératrices: " & Chr(13) & "Sélectionner une surface")
        HelpProvider1.SetHelpKeyword(Me, "Génératrices")
    End Sub

End Class
