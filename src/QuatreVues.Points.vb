' Handles the menu commands and pointing routines of the four-view editing form. Most menu
' handlers only set the form-level Mode string or the Entités filter, show a matching tooltip and
' set a help keyword; the work happens later, when a click in a view reaches a routine chosen by
' that Mode. The point routines share form-level state: Point1, Droite1, Cercle1, Plan1,
' CourbeLT1, Bézier1, the ValidX/ValidY/ValidZ flags, Sauf and EntitésSélectionnées. Each routine
' calls Repère with a space-separated list of type names. Afterwards it reads that string as the
' single type that was hit, or as "Rien", together with the index Rep into Géométrie and the
' location Où. A finished point is added to Géométrie and followed by Refresh and PetitPoucet.
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

#Region "METHODES"

    Private Sub MnuEffacerSurfaces_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEffacerSurfaces.Click
        ' Sets the form-level type filter to a space-separated list of type names. The tooltip
        ' also shows the current Mode.
        Entités = "Surface Bézier Surface MiCô"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des surfaces")
        HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub
    Private Sub MnuEffacerPlans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEffacerPlans.Click
        Entités = "Plan"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des plans")
        HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub
    Private Sub MnuCréationCercleAxeRayon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationCercleAxeRayon.Click
        Mode = "Cercle Axe+Point"
        AfficheInfoBulle("Cercle Axe+Point")
        HelpProvider1.SetHelpKeyword(Me, "Cercle Axe + point (3D)")
    End Sub
    Private Sub MnuCréationCercle3Points_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationCercle3Points.Click
        Mode = "Cercle 3 Points"
        AfficheInfoBulle("Cercle 3 Points")
        HelpProvider1.SetHelpKeyword(Me, "Cercle 3 points (3D)")
    End Sub
    Private Sub MnuCréationCercleConcentrique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationCercleConcentrique.Click
        Mode = "Cercle concentrique"
        AfficheInfoBulle("Cercle concentrique")
        HelpProvider1.SetHelpKeyword(Me, "Cercle concentrique (3D)")
    End Sub
    Private Sub MnuCréationPlanDirection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPlanDirection.Click
        Mode = "Plan (Point & droite)"
        AfficheInfoBulle("Plan perpendiculaire à une direction" & vbCr & "... et passant par un point")
        HelpProvider1.SetHelpKeyword(Me, "Orientation et point")
    End Sub
    Private Sub MnuCréationPlan3points_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPlan3points.Click
        Mode = "Plan 3 points"
        AfficheInfoBulle("Plan défini par 3 points" & vbCr & "Sélectionner les points")
        HelpProvider1.SetHelpKeyword(Me, "Plan 3 points")
    End Sub
    Private Sub MnuCréationPlanCercle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPlanCercle.Click
        Mode = "Plan de cercle"
        AfficheInfoBulle("Plan contenant un cercle" & vbCr & "Sélectionner le cercle")
        HelpProvider1.SetHelpKeyword(Me, "Plan de cercle")
    End Sub
    Private Sub MnuCréationPlanParallèle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPlanParallèle.Click
        Mode = "Plan parallèle"
        AfficheInfoBulle("Sélectionner un plan et un point")
        HelpProvider1.SetHelpKeyword(Me, "Plan parallèle")
    End Sub
    Private Sub MnuCréationPlanPerpendiculaire_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPlanPerpendiculaire.Click
        Mode = "Plan perpendiculaire"
        AfficheInfoBulle("Cliquer sur une droite, un cercle," & vbCr & "ou une courbe")
        HelpProvider1.SetHelpKeyword(Me, "Plan perpendiculaire")
    End Sub
    ''' <summary>
    ''' Cadrage runs after the modal dialog is closed and disposed, whatever button closed it.
    ''' </summary>
    Private Sub MnuOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuOptions.Click
        HelpProvider1.SetHelpKeyword(Me, "Options")
        Dim Options As New FeuilleOptions
        Options.ShowDialog()
        Options.Dispose()
        Cadrage()
    End Sub
    ''' <summary>
    ''' Puts the same text on the picture box of all four views. When InfoBulle is off, RemoveAll
    ''' clears every tooltip on ToolTip1 instead.
    ''' </summary>
    Public Sub AfficheInfoBulle(ByVal Texte As String)
        If InfoBulle Then
            ToolTip1.SetToolTip(VueF.PictureBox1, Texte) : ToolTip1.SetToolTip(VueG.PictureBox1, Texte)
            ToolTip1.SetToolTip(VueD.PictureBox1, Texte) : ToolTip1.SetToolTip(VueP.PictureBox1, Texte)
            ToolTip1.Active = True
        Else
            ToolTip1.RemoveAll()
        End If
    End Sub
    ''' <summary>
    ''' There is no Handles clause here; it only shows the clicked panel's text in a message box.
    ''' </summary>
    Private Sub BarrEtat_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs)
        MsgBox("Case cliquée = " & e.StatusBarPanel.Text)
    End Sub

#Region "Sous-procédures de POINT"

    Private Sub MnuCréationPointCoordonnées_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCréationPointCoordonnées.Click
        Mode = "Point Coordonnées"

        HelpProvider1.SetHelpKeyword(Me, "Point : coordonnées numériques (3D)")
        Dim Editeur As New EditeurPoint
        Editeur.Aide("Point : coordonnées numériques (3D)")
        Editeur.Text = "Coordonnées"
        ' The editor opens with Point1's current coordinates. Cancelling adds nothing and leaves
        ' Point1 as it was.
        Editeur.ValX = Point1.X : Editeur.valY = Point1.Y : Editeur.valZ = Point1.Z
        If Editeur.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Point1 = New Point3D(Editeur.ValX, Editeur.valY, Editeur.valZ)
            Géométrie.Add(Point1)
            Refresh() : PetitPoucet()
            ' Point1 is cleared only after the point is stored, so the next creation starts empty.
            Point1 = Nothing
        End If
        Editeur.Dispose()
    End Sub

#End Region


    Private Sub MnuModifCercleRepérage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleRepérage.Click
        Mode = "Editer Cercle"
        AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & vbCr & "Shift = valeurs numériques")
    End Sub
    Private Sub MnuModifCercleCentre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleCentre.Click
        Mode = "Editer centre"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme nouveau centre")
        HelpProvider1.SetHelpKeyword(Me, "Modifier le centre d' un cercle")
    End Sub
    Private Sub MnuModifCercleRayon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleRayon.Click
        AfficheInfoBulle("Modifier le rayon d' un cercle")
        HelpProvider1.SetHelpKeyword(Me, "Modifier le rayon d' un cercle")
        Dim Editeur As New EditeurLongueur
        Editeur.Text = "RAYON"
        Editeur.Nombre = Cercle1.Rayon
        If Editeur.ShowDialog() = DialogResult.OK Then
            Dim val As Double = Editeur.Nombre
            ' A zero or negative radius is ignored without any message, and the circle is left
            ' unchanged.
            If val > 0 Then
                Cercle1.Rayon = val
                Cercle1.Valider(36)
                EntitésSélectionnées = New Collection
                Voir(Cercle1)
            End If
        End If
        Editeur.Dispose()
    End Sub
    Private Sub MnuModifCercleOrigine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleOrigine.Click
        Mode = "Editer Origine Cercle"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme Origine du cercle")
        HelpProvider1.SetHelpKeyword(Me, "Modifier l' origine d' un arc de cercle")
    End Sub
    Private Sub MnuModifCercleExtrémité_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleExtrémité.Click
        Mode = "Editer Extrémité Cercle"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme Origine du cercle")
        HelpProvider1.SetHelpKeyword(Me, "Modifier l' extrémité d' un arc de cercle")
    End Sub
    Private Sub MnuModifCercleSens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleSens.Click
        ' Swapping the start and end angles runs the same arc in the opposite direction.
        Dim alpha As Double = Cercle1.Alpha0
        Cercle1.Alpha0 = Cercle1.Alpha1
        Cercle1.Alpha1 = alpha : Cercle1.Valider(36)
        HelpProvider1.SetHelpKeyword(Me, "Modifier le sens d' un cercle")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
    Private Sub MnuModifCercleFermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleFermer.Click
        ' Fixing the angles at 0 and 2π turns any arc into a full circle, whatever its angles were
        ' before.
        Cercle1.Alpha0 = 0 : Cercle1.Alpha1 = 2 * Math.PI : Cercle1.Valider(36)
        HelpProvider1.SetHelpKeyword(Me, "Fermer un cercle")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
    ''' <summary>
    ''' Gives the other part of the circle, with the start at the old end. Example: Alpha0 = 0 and
    ''' Alpha1 = π/2 give s = 1, so the new angles are π/2 and 2π, covering the remaining 3π/2. When
    ''' the two angles are equal, s = 0 and the angles are only swapped.
    ''' </summary>
    Private Sub MnuModifCercleComplément_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifCercleComplément.Click
        Dim s As Integer = Math.Sign(Cercle1.Alpha1 - Cercle1.Alpha0), val As Double = Cercle1.Alpha0
        Cercle1.Alpha0 = Cercle1.Alpha1
        Cercle1.Alpha1 = val + 2 * Math.PI * s : Cercle1.Valider(36)
        HelpProvider1.SetHelpKeyword(Me, "Modifier le sens d' un cercle")
        EntitésSélectionnées = New Collection
        Voir(Cercle1)
    End Sub
#End Region

#Region "Sous-procédures de POINT3D"
    ''' <summary>
    ''' Creates a point by clicking. Before the pick, the index of each Point3D in Géométrie is put
    ''' into Sauf, which PointageOK passes to Repère.
    ''' </summary>
    Private Sub PointPointage(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim n As Integer = Géométrie.Count
        For i As Integer = 1 To n
            ' The match is made on the full runtime type name, so only that exact nested type is
            ' counted. Collection indexes start at 1.
            If Géométrie(i).GetType.ToString = "Vallevo.ModuleGéométrie+Point3D" Then Sauf.Add(i)
        Next
        If PointageOK(Vue, X, Y, Z) Then
            Géométrie.Add(Point1) : EntitésSélectionnées = New Collection : Refresh() : PetitPoucet()
        End If
        ' Sauf is emptied whether or not the point was accepted, so later searches are not
        ' affected.
        Sauf = New Collection
    End Sub
    ''' <summary>
    ''' Builds Point1 over one or more clicks and returns True once X, Y and Z are all known. The
    ''' Valid flags carry over between calls until a point is completed or cancelled.
    ''' </summary>
    Private Function PointageOK(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Boolean
        ' This local Entités hides the form-level filter set by the Effacer menus, so that filter
        ' has no effect on this search.
        Dim Entités As String = "Point Origine Extrémité Centre Droite Courbe de Bézier Courbe MiCô Cercle"
        Rep = Repère(Entités, Où, Près, Sauf, Dans)
        ' With no view, all three coordinates count as known at once, so the later branch that
        ' draws a recall line never runs without a view.
        If Vue Is Nothing Then
            ValidX = True : ValidY = True : ValidZ = True
        Else
            ' A view supplies a coordinate when column 0 or 1 of that axis's matrix row is
            ' non-zero. Only the first view to supply a coordinate sets it; later clicks do not
            ' overwrite it. Example: a view whose rows 0 and 2 are non-zero sets X and Z, and Y
            ' waits for a view whose row 1 is non-zero.
            If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then
                If Not ValidX Then Point1.X = X
                ValidX = True
            End If
            If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then
                If Not ValidY Then Point1.Y = Y
                ValidY = True
            End If
            If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then
                If Not ValidZ Then Point1.Z = Z
                ValidZ = True
            End If
        End If
        ' A hit on any listed entity fixes all three coordinates at once. A point hit reuses the
        ' stored point; any other hit makes a new point at the location Où.
        If Entités <> "Rien" Then
            If Entités = "Point" Then
                Point1 = CType(Géométrie(Rep), Point3D)
            Else
                Point1 = New Point3D(Où)
            End If
            ValidX = True : ValidY = True : ValidZ = True
        End If

        ' Shift makes the click open a numeric editor. The last selected entity is removed first.
        ' Hits on a line or a circle get an editor for the position along that element; any other
        ' hit gets the plain X/Y/Z editor.
        If Shift Then
            Shift = False
            Voir(Point1)
            HelpProvider1.SetHelpKeyword(Me, "Point : coordonnées numériques (3D)")
            EntitésSélectionnées.Remove(EntitésSélectionnées.Count)
            If Entités = "Droite" Then
                ' A cancel here leaves the function through Exit Function, so it returns False
                ' without resetting the Valid flags.
                If EditerPositionNumériqueSurDroite(CType(Géométrie(Rep), Droite), Point1.Coor, Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Function
            ElseIf Entités = "Cercle" Then
                If EditerPositionNumériqueSurCercle(CType(Géométrie(Rep), Cercle), Point1.Coor, Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Function
            Else
                Dim Editeur As New EditeurPoint
                Editeur.Aide("Point : coordonnées numériques (3D)")
                Editeur.Text = "Coordonnées"
                Editeur.ValX = Point1.X : Editeur.valY = Point1.Y : Editeur.valZ = Point1.Z
                If Editeur.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Point1 = New Point3D(Editeur.ValX, Editeur.valY, Editeur.valZ)
                Else
                    EntitésSélectionnées = New Collection
                    ' On a cancel, all three flags are reset, so the next click starts a new
                    ' point.
                    PointageOK = False : ValidX = False : ValidY = False : ValidZ = False : Refresh() : Editeur.Dispose()
                    Exit Function
                End If
                Editeur.Dispose()
            End If
            ' Clearing the flags and the recall line after an edit lets the next point start from
            ' nothing.
            ValidX = False : ValidY = False : ValidZ = False : EffaceRappel()
            PointageOK = True : Point1.Couleur = CouleurParDéfaut : Point1.Visible = True
        Else
            If ValidX And ValidY And ValidZ Then
                PointageOK = True : Point1.Couleur = CouleurParDéfaut : Point1.Visible = True
                ValidX = False : ValidY = False : ValidZ = False : EffaceRappel()
            Else
                ' The point is still incomplete. A recall line is built from the current view's
                ' matrix and the coordinates known so far, to guide the next click in another
                ' view.
                PointageOK = False : LignRapL = New Rappel(Vue.Matrice, Point1.Coor)
                Voir(LignRapL)
            End If
        End If
    End Function
    ''' <summary>
    ''' Adds the midpoint of the picked line. Example: origin (0,0,0) and end (2,4,6) give (1,2,3).
    ''' </summary>
    Private Sub PointMilieu()
        Dim Entités As String = "Droite"
        Rep = Repère(Entités, Où, Près, Nothing, Dans)
        If Entités = "Droite" Then
            Droite1 = CType(Géométrie(Rep), Droite)
            Point1 = Nothing : Point1.Couleur = CouleurParDéfaut : Point1.Visible = True
            Point1.X = (Droite1.Origine.X + Droite1.Extrémité.X) / 2
            Point1.Y = (Droite1.Origine.Y + Droite1.Extrémité.Y) / 2
            Point1.Z = (Droite1.Origine.Z + Droite1.Extrémité.Z) / 2
            ' After storing the point, Droite1 is replaced with a new Droite(0, 1) and Point1 is
            ' cleared.
            Géométrie.Add(Point1) : PetitPoucet() : Refresh() : Droite1 = New Droite(0, 1) : Point1 = Nothing
        End If
    End Sub
    Private Sub PointCentre()
        Dim Entités As String = "Cercle"
        Rep = Repère(Entités, Où, Près, Nothing, Dans)
        ' A hit on a circle adds its centre. A hit on a centre marker adds a new point at the
        ' location Où.
        If Entités = "Cercle" Then
            Cercle1 = CType(Géométrie(Rep), Cercle)
            Point1 = Cercle1.Centre
            Géométrie.Add(Point1) : PetitPoucet() : Refresh() : Point1 = Nothing
        ElseIf Entités = "Centre" Then
            Point1 = New Point3D(Où)
            Géométrie.Add(Point1) : PetitPoucet() : Refresh() : Point1 = Nothing
        End If
    End Sub
    Private Sub PointExtrémité()
        Dim Entités As String = "Origine Extrémité"
        Rep = Repère(Entités, Où, Près, Nothing, Dans)
        ' Repère narrows the list to the one type that was hit, so either word is accepted, and
        ' the new point is placed at the hit location.
        If Entités = "Origine" Or Entités = "Extrémité" Then
            Point1 = New Point3D(Où) : Point1.Couleur = CouleurParDéfaut : Point1.Visible = True
            Géométrie.Add(Point1) : PetitPoucet() : Refresh() : Point1 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Intersects a plane with a line, circle, Bézier curve or CourbeLT curve, picked over two
    ''' clicks in either order. The Visible flag of Plan1 and of each curve holder marks what is
    ''' already chosen, and the search list holds only the kinds still missing.
    ''' </summary>
    Private Sub PointIntersection()
        Dim Entités As String = ""
        If Not Plan1.Visible Then Entités += "Plan "
        If Not (Droite1.Visible Or Cercle1.Visible Or CourbeLT1.Visible Or Bézier1.Visible) Then
            Entités += "Droite Cercle Courbe MiCô Courbe de Bézier"
        End If
        Rep = Repère(Entités, Où, Près, Nothing, Dans)
        If Entités = "Plan" Then
            Plan1 = CType(Géométrie(Rep), Plan) : Plan1.Visible = True
            Voir(Plan1)
        ElseIf Entités = "Droite" Then
            GoTo Veut_Droite
        ElseIf Entités = "Cercle" Then
            GoTo Veut_Cercle
        ElseIf Entités = "Courbe MiCô" Then
            GoTo Veut_Courbe
        ElseIf Entités = "Courbe de Bézier" Then
            GoTo Veut_Bézier
        Else
            'Erreur de sélection
        End If
        GoTo L
Veut_Droite:
        Droite1 = CType(Géométrie(Rep), Droite) : Droite1.Visible = True : Voir(Droite1)
        GoTo L
Veut_Cercle:
        Cercle1 = CType(Géométrie(Rep), Cercle) : Cercle1.Visible = True : Voir(Cercle1)
        GoTo L
Veut_Courbe:
        CourbeLT1 = CType(Géométrie(Rep), CourbeLT) : CourbeLT1.Visible = True
        Voir(CourbeLT1)
        GoTo L
Veut_Bézier:
        Bézier1 = CType(Géométrie(Rep), Bézier) : Bézier1.Visible = True : Voir(Bézier1)
' The intersection is computed only when both a plane and a curve have been chosen; otherwise the
' routine only shows the element just picked.
L:
        If Plan1.Visible Then
            If Droite1.Visible Then
                Point1 = New Point3D(IntDrtPln(Droite1, Plan1))
                Droite1 = New Droite(0, 1)
            ElseIf Cercle1.Visible Then
                ' A circle can cut the plane twice. The second point is stored here, and the first
                ' is stored by the common block at the end when it is visible.
                IntCrcPln(Cercle1, Plan1, Point1, Point2)
                If Point2.Visible Then Géométrie.Add(Point2)
                ' With no first point, only a redraw is done, which removes the highlighted
                ' elements.
                If Not Point1.Visible Then Refresh()
                Cercle1 = New Cercle(0, 2 * Math.PI)
            Else
                If CourbeLT1.Visible Then
                    Dim Col As Collection = IntCrbPln(CourbeLT1, Plan1)
                    ' An empty result shows a message and clears Plan1, so the next try starts by
                    ' picking a plane again.
                    If Col.Count = 0 Then
                        Refresh() : Plan1 = Nothing
                        MsgBox("Pas d'intersection", MsgBoxStyle.Information, "ATTENTION")
                    Else
                        Dim Coor As Coordonnées
                        ' Every point found on the curve is stored, then Point1 and Plan1 are
                        ' cleared, so the final block does not add anything more.
                        For Each Coor In Col
                            Point1 = New Point3D(Coor)
                            Géométrie.Add(Point1)
                        Next
                        PetitPoucet() : Refresh() : Point1 = Nothing : Plan1 = Nothing
                    End If
                    CourbeLT1 = New CourbeLT(New Collection)
                ElseIf Bézier1.Visible Then
                    Dim Col As Collection = IntBzrPln(Bézier1, Plan1)
                    If Col.Count = 0 Then
                        Refresh() : Plan1 = Nothing
                        MsgBox("Pas d'intersection", MsgBoxStyle.Information, "ATTENTION")
                    Else
                        For Each Coor As Coordonnées In Col
                            Point1 = New Point3D(Coor)
                            Géométrie.Add(Point1)
                        Next
                        PetitPoucet() : Refresh() : Point1 = Nothing : Plan1 = Nothing
                    End If
                    Bézier1 = New Bézier(0, 1)
                End If
            End If
        End If
        ' The line and circle results end here. A visible Point1 is stored, and Point1, Point2 and
        ' Plan1 are cleared for the next intersection.
        If Point1.Visible Then
            Point1.Couleur = CouleurParDéfaut
            Géométrie.Add(Point1) : PetitPoucet() : Refresh() : Point1 = Nothing : Point2 = Nothing : Plan1 = Nothing
        End If
    End Sub
#End Region

End Class
