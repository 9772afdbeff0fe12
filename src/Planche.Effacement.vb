' Handles the Affichage menu of the drawing form: hiding a picked element, showing a hidden one
' again, and adding flattened copies of elements onto the current drawing plane. Géométrie is the
' store they all share. Effacer and Rappeler delete nothing; they switch Visible and write each
' changed item back at the same index, so indices held in Rep and IZoneCliquée stay valid. The
' menu click handlers only set Mode, the context menu and a prompt, and Effacer and Rappeler then
' resolve the pick through Repère. Items that share a Lien value are handled as one figure, and
' Projeter stamps the copies it adds with the Lien it is given.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

#End Region

    ''' <summary>
    ''' Adds to Géométrie a copy of Elément flattened to depth Dessin1.Profondeur in the frame of
    ''' Dessin1.Matrice, and leaves the original in place. Each case brings the element into that
    ''' frame, sets its Z values to the depth, takes it back and stamps Lien. Points, lines and
    ''' circles already within 1e-7 of the depth add nothing, while curves and Bézier nets are
    ''' always added. Types with no case here are ignored.
    ''' </summary>
    Private Sub Projeter(ByVal Elément As Object, ByVal Lien As Long)
        Dim P3 As Point3D, C1 As Cercle
        Select Case Elément.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D"
                Dim Pt0 As Coordonnées
                P3 = CType(Elément, Point3D)
                Pt0 = Déplace(P3.Coor, Dessin1.Matrice)
                ' With Profondeur 5, a point at local Z 5.00000005 counts as on the plane and is
                ' skipped; a point at Z 3 gets Z 5 and a new Point3D is added.
                If Math.Abs(Pt0.Z - Dessin1.Profondeur) > 0.0000001 Then
                    Pt0.Z = Dessin1.Profondeur
                    P3 = New Point3D(Replace(Pt0, Dessin1.Matrice))
                    P3.Lien = Lien
                    Géométrie.Add(P3)
                End If
            Case "Vallevo.ModuleGéométrie+Droite"
                Dim D0 As Droite
                D0 = CType(Elément, Droite)
                D0 = CType(Monter(D0, Dessin1.Matrice), Droite)
                ' One endpoint off the plane is enough to project the line, and both endpoints are
                ' then set to the depth, so a line already in the plane is not duplicated.
                If Math.Abs(D0.Pt0.Z - Dessin1.Profondeur) > 0.0000001 Or Math.Abs(D0.Pt1.Z - Dessin1.Profondeur) > 0.0000001 Then
                    D0.Pt0.Z = Dessin1.Profondeur
                    D0.Pt1.Z = Dessin1.Profondeur
                    D0 = CType(Démonter(D0, Dessin1.Matrice), Droite)
                    ' The copy is forced visible even when the source line was erased.
                    D0.Visible = True
                    D0.Lien = Lien
                    Géométrie.Add(D0)
                End If
            Case "Vallevo.ModuleGéométrie+Cercle"
                Dim Pt1 As Coordonnées
                C1 = CType(Elément, Cercle)
                C1 = CType(Monter(C1, Dessin1.Matrice), Cercle)
                ' When the circle's own Matrice(2,2) is ±1 in the drawing frame, the code treats
                ' the projection as still a circle, so only the Z of its Vecteur is moved to the
                ' depth.
                If 1 - Math.Abs(C1.Matrice(2, 2)) < 0.0000001 Then 'C'est un Cercle
                    If Math.Abs(C1.Vecteur.Z - Dessin1.Profondeur) > 0.0000001 Then
                        C1.Vecteur.Z = Dessin1.Profondeur
                        C1 = CType(Démonter(C1, Dessin1.Matrice), Cercle)
                        C1.Lien = Lien
                        Géométrie.Add(C1)
                    End If
                Else
                    ' Otherwise the projection is rebuilt as a CourbeLT through the circle's
                    ' Points, each set to the depth and taken back with Replace one at a time
                    ' instead of through Démonter.
                    CourbeLT1 = New CourbeLT(New Collection)
                    For Each Pt1 In C1.Points
                        Pt1.Z = Dessin1.Profondeur
                        Pt1 = Replace(Pt1, Dessin1.Matrice)
                        CourbeLT1.Lieu.Add(Pt1)
                    Next Pt1
                    CourbeLT1.Tangenter(Nothing)
                    CourbeLT1.Valider()
                    CourbeLT1.Visible = True
                    CourbeLT1.Lien = Lien
                    Géométrie.Add(CourbeLT1)
                    ' CourbeLT1 is a form field shared with other code; giving it a fresh empty
                    ' curve after Add keeps later use of the field away from the curve now held in
                    ' Géométrie.
                    CourbeLT1 = New CourbeLT(New Collection)
                End If
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                Dim CLT0 As CourbeLT, Pt1 As Coordonnées
                CLT0 = CType(Elément, CourbeLT)
                CLT0 = CType(Monter(CLT0, Dessin1.Matrice), CourbeLT)
                CourbeLT1 = New CourbeLT(New Collection)
                Pt1 = New Coordonnées
                ' These collections are indexed from 1, as Microsoft.VisualBasic.Collection is.
                For I1 As Integer = 1 To CLT0.Lieu.Count
                    Pt1 = CType(CLT0.Lieu.Item(I1), Coordonnées)
                    Pt1.Z = Dessin1.Profondeur
                    CourbeLT1.Lieu.Add(Pt1)
                Next
                ' Tangent entries get Z 0 rather than the depth, which removes their out-of-plane
                ' part, while the Lieu points are moved onto the plane.
                For I1 As Integer = 1 To CLT0.Tangentes0.Count
                    Pt1 = CType(CLT0.Tangentes0.Item(I1), Coordonnées)
                    Pt1.Z = 0
                    CourbeLT1.Tangentes0.Add(Pt1)
                Next
                For I1 As Integer = 1 To CLT0.Tangentes1.Count
                    Pt1 = CType(CLT0.Tangentes1.Item(I1), Coordonnées)
                    Pt1.Z = 0
                    CourbeLT1.Tangentes1.Add(Pt1)
                Next
                CourbeLT1 = CType(Démonter(CourbeLT1, Dessin1.Matrice), CourbeLT)
                CourbeLT1.Valider()
                CourbeLT1.Visible = True
                ' The colour comes from the item at index Rep, not from Elément, so Rep must index
                ' a valid Géométrie item whenever a curve or Bézier is projected.
                CourbeLT1.Couleur = Géométrie.Item(Rep).Couleur
                CourbeLT1.Lien = Lien
                Géométrie.Add(CourbeLT1)
                CourbeLT1 = New CourbeLT(New Collection)
            Case "Vallevo.ModuleGéométrie+Bézier"
                Dim B1 As Bézier, Pt1 As Coordonnées
                B1 = CType(Elément, Bézier)
                B1 = CType(Monter(B1, Dessin1.Matrice), Bézier)
                Bézier1 = New Bézier(New Collection)
                Pt1 = New Coordonnées
                ' Only the control net Réseau is copied and flattened into Bézier1.
                For I1 As Integer = 1 To B1.Réseau.Count
                    Pt1 = CType(B1.Réseau.Item(I1), Coordonnées)
                    Pt1.Z = Dessin1.Profondeur
                    Bézier1.Réseau.Add(Pt1)
                Next I1
                Bézier1 = CType(Démonter(Bézier1, Dessin1.Matrice), Bézier)
                Bézier1.Valider()
                Bézier1.Visible = True
                Bézier1.Couleur = Géométrie.Item(Rep).Couleur
                Bézier1.Lien = Lien
                Géométrie.Add(Bézier1)
                ' The shared Bézier1 field is reset for the same reason as CourbeLT1 above.
                Bézier1 = New Bézier(New Collection)
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the Affichage menu opens: it sets the kinds of entity Repère may pick, then greys
    ''' or checks the items from the current state before CopieMenu.
    ''' </summary>
    Private Sub MnuAffichage_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichage.Select

        HelpProvider1.SetHelpKeyword(Me, "Affichage (dessin 2D)")
        MenuInitialise()
        ContextMenu = Nothing
        ' Effacer and Rappeler both read this list, as the filter for Repère and through InStr for
        ' "Zone".
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Cercle Cote Texte Zone Symbole"
        ListeEffacés()
        ' Effacer is offered only when Dessin1.Dans holds something to pick.
        If Dessin1.Dans.Count = 0 Then
            MnuAffichageEffacer.Enabled = False
        Else
            MnuAffichageEffacer.Enabled = True
        End If
        ' Rappeler and Supprimer both need at least one erased item; with an empty Effacés both
        ' stay greyed.
        If Effacés.Count = 0 Then
            MnuAffichageRappeler.Enabled = False 'Grisé
            MnuAffichageSupprimer.Enabled = False 'Grisé
        Else
            MnuAffichageRappeler.Enabled = True 'Dégrisé
            MnuAffichageSupprimer.Enabled = True 'Dégrisé
        End If
        ' These checks only mirror the current flags; no flag is changed here.
        If VoirEffacés Then
            MnuAffichageEffacés.Checked = True
        Else
            MnuAffichageEffacés.Checked = False
        End If
        If Voir3D Then
            MnuAffichage3D.Checked = True
        Else
            MnuAffichage3D.Checked = False
        End If
        If InfoBulle Then
            MnuAffichageInfoBulle.Checked = True
        Else
            MnuAffichageInfoBulle.Checked = False
        End If
        If Dessin1.VoirBordure Then
            MnuAffichageCartouche.Checked = True
        Else
            MnuAffichageCartouche.Checked = False
        End If
        If Dessin1.CadrillageActif Then
            MnuAffichageCadrillage.Checked = True
        Else
            MnuAffichageCadrillage.Checked = False
        End If
        CopieMenu(MnuAffichage, sender)

    End Sub

#Region "Effacer une géométrie"

    Private Sub MnuAffichageEffacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageEffacer.Click

        ' Only records the pending action, the context menu and the prompt; no geometry changes
        ' here.
        Mode = "Effacer"
        ContextMenu = MenuSélectionner
        AfficheInfoBulle("Sélectionner l'élément à effacer")
        HelpProvider1.SetHelpKeyword(Me, "Effacer (dessin 2D)")

    End Sub

    ''' <summary>
    ''' Hides the picked element or, if it belongs to a figure, every Point3D, Droite, Cercle,
    ''' Bézier and CourbeLT sharing its Lien, then calls PetitPoucet, repaints and rebuilds the
    ''' erased list.
    ''' </summary>
    Private Sub Effacer()

        Dim Entité As String = Entités
        ' Repère searches Dans with a copy of Entités and returns an index into Géométrie; if
        ' Entité is "Rien" afterwards nothing matched, and the clicked zone IZoneCliquée (0 for
        ' none) is tried instead.
        Rep = Repère(Entité, Où, Près, Sauf, Dans)
        If Entité = "Rien" Then
            Dessin1.Refresh()
            If IZoneCliquée = 0 Then Exit Sub
            ' InStr returns a position, so And with the Boolean tests that zones are allowed; And
            ' evaluates both sides, so IZoneCliquée must be a valid index whenever it is not 0.
            ' Only a visible zone can be erased.
            If InStr(Entités, "Zone") And Géométrie.Item(IZoneCliquée).Visible = True Then
                Entité = "Zone"
                Rep = IZoneCliquée
            Else
                Exit Sub
            End If
        End If
        Dim Elément As Object = Géométrie.Item(Rep)
        ' A positive result means the element belongs to a figure; otherwise it is handled alone.
        FigureCourante = LienFigure(Elément)
        If FigureCourante > 0 Then
            ' Every item of the five handled types is removed and re-added, whether it matched or
            ' not; other types are passed over.
            For I1 As Integer = 1 To Géométrie.Count
                Select Case Géométrie.Item(I1).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        Point1 = CType(Géométrie.Item(I1), Point3D)
                        If Point1.Lien = FigureCourante Then Point1.Visible = False
                        ' Remove then Add before I1 puts the item back in its own slot: for A,B,C
                        ' with I1 = 2, Remove gives A,C and Add before C gives A,B,C again, so
                        ' indices stay valid during the loop.
                        Géométrie.Remove(I1)
                        Géométrie.Add(Point1, , I1)
                        ' Clearing the shared field after write-back leaves it holding nothing
                        ' from Géométrie.
                        Point1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Droite1 = CType(Géométrie.Item(I1), Droite)
                        If Droite1.Lien = FigureCourante Then Droite1.Visible = False
                        Géométrie.Remove(I1)
                        Géométrie.Add(Droite1, , I1)
                        Droite1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Cercle1 = CType(Géométrie.Item(I1), Cercle)
                        If Cercle1.Lien = FigureCourante Then Cercle1.Visible = False
                        Géométrie.Remove(I1)
                        Géométrie.Add(Cercle1, , I1)
                        Cercle1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Bézier1 = CType(Géométrie.Item(I1), Bézier)
                        If Bézier1.Lien = FigureCourante Then Bézier1.Visible = False
                        Géométrie.Remove(I1)
                        Géométrie.Add(Bézier1, , I1)
                        Bézier1 = Nothing
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        CourbeLT1 = CType(Géométrie.Item(I1), CourbeLT)
                        If CourbeLT1.Lien = FigureCourante Then CourbeLT1.Visible = False
                        Géométrie.Remove(I1)
                        Géométrie.Add(CourbeLT1, , I1)
                        CourbeLT1 = Nothing
                End Select
            Next
        Else
            ' Elément is typed Object, so Visible is set late-bound; the remove and re-add keeps
            ' it at index Rep.
            Elément.Visible = False
            Géométrie.Remove(Rep)
            Géométrie.Add(Elément, , Rep)
        End If
        PetitPoucet()
        Me.Refresh()
        ' The erased list is rebuilt after the change, so Rappeler and the menu see the newly
        ' hidden items.
        ListeEffacés()
    End Sub

#End Region

#Region "Rappeler une géométrie effacée"

    Private Sub MnuAffichageRappeler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageRappeler.Click

        Mode = "Rappeler"
        ContextMenu = MenuSélectionner
        ' Hidden items are drawn only when VoirEffacés is on, so it is switched on and the form
        ' repainted before the pick.
        If VoirEffacés = False Then
            VoirEffacés = True
            Me.Refresh()
        End If
        AfficheInfoBulle("Sélectionner l'élément à rappeler")
        HelpProvider1.SetHelpKeyword(Me, "Rappeler (dessin 2D)")

    End Sub

    ''' <summary>
    ''' Mirrors Effacer, but searches Effacés instead of Dans and sets Visible to True, with the
    ''' same figure handling and write-back by index.
    ''' </summary>
    Private Sub Rappeler()

        Dim Entité As String = Entités
        Rep = Repère(Entité, Où, Près, Sauf, Effacés)
        If Entité = "Rien" Then
            Dessin1.Refresh()
            If IZoneCliquée = 0 Then Exit Sub
            ' Here the fallback zone must be hidden, since only erased items can be recalled.
            If InStr(Entités, "Zone") And Géométrie.Item(IZoneCliquée).Visible = False Then
                Entité = "Zone"
                Rep = IZoneCliquée
            Else
                Exit Sub
            End If
        End If
        Dim Elément As Object = Géométrie.Item(Rep)
        FigureCourante = LienFigure(Elément)
        If FigureCourante > 0 Then
            For I1 As Integer = 1 To Géométrie.Count
                Select Case Géométrie.Item(I1).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        Point1 = CType(Géométrie.Item(I1), Point3D)
                        If Point1.Lien = FigureCourante Then Point1.Visible = True
                        Géométrie.Remove(I1)
                        Géométrie.Add(Point1, , I1)
                        Point1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Droite1 = CType(Géométrie.Item(I1), Droite)
                        If Droite1.Lien = FigureCourante Then Droite1.Visible = True
                        Géométrie.Remove(I1)
                        Géométrie.Add(Droite1, , I1)
                        Droite1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Cercle1 = CType(Géométrie.Item(I1), Cercle)
                        If Cercle1.Lien = FigureCourante Then Cercle1.Visible = True
                        Géométrie.Remove(I1)
                        Géométrie.Add(Cercle1, , I1)
                        Cercle1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Bézier1 = CType(Géométrie.Item(I1), Bézier)
                        If Bézier1.Lien = FigureCourante Then Bézier1.Visible = True
                        Géométrie.Remove(I1)
                        Géométrie.Add(Bézier1, , I1)
                        Bézier1 = Nothing
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        CourbeLT1 = CType(Géométrie.Item(I1), CourbeLT)
                        If CourbeLT1.Lien = FigureCourante Then CourbeLT1.Visible = True
                        Géométrie.Remove(I1)
                        Géométrie.Add(CourbeLT1, , I1)
                        CourbeLT1 = Nothing
                End Select
            Next
        Else
            ' A lone element is shown again and written back at index Rep.
            Elément.Visible = True
            Géométrie.Remove(Rep)
            Géométrie.Add(Elément, , Rep)
        End If
        PetitPoucet()
        Me.Refresh()
        ListeEffacés()
    End Sub

#End Region

End Class
