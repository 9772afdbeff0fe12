' Part of the Planche drawing-sheet form. It fills a closed outline with parallel hatch segments,
' paints a trial fill of the outline's straight edges, and handles the sheet's menu events for
' output, grid, margin, zones, symbols and text. Hatching reads the shared Contour collection and
' flattens it through Monter into plain segments. It then asks for angle and spacing, sweeps a
' long line across the sheet, and adds each stretch between paired crossings back through Démonter
' into Géométrie under a new figure. The menu handlers edit the current Zone1, Symbole1 or Texte1,
' or sheet-wide settings, and then call PetitPoucet, Voir or Refresh; the zone edits use Iédit as
' Zone1's index in Géométrie.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "DESSIN DES ENTITES GRAPHIQUES"
    ''' <summary>
    ''' Hatches the outline in Contour. It reduces the outline to straight segments, lets the user
    ''' choose the angle, the spacing and the Allu mode, then steps a parallel line across the
    ''' sheet. Each inside stretch becomes a Droite in Géométrie, and Surf accumulates an
    ''' approximate hatched area.
    ''' </summary>
    Private Sub Hachurer()
        Dim g As Graphics = Dessin1.PictureBox1.CreateGraphics
        ' An empty outline leaves nothing to hatch, so the dialog is never shown.
        If Contour.Count = 0 Then g.Dispose() : Exit Sub
        Dim r, s, t, u, v, w, x, y As Double
        Dim FrontièreTemporaire As New Microsoft.VisualBasic.Collection
        Dim Ajustement As OptionsHachures
        Dim C As Coordonnées
        Dim Ha As Droite
        Dim Uhachure As Double
        ' Each supported entity type is brought into the view frame of Dessin1.Matrice through
        ' Monter. Any other type is ignored and contributes no crossings.
        For Each E In Contour
            Select Case E.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    FrontièreTemporaire.Add(Monter(E, Dessin1.Matrice, Nothing))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim Cer As Cercle = Monter(E, Dessin1.Matrice, Nothing)
                    Dim Dro As New Droite(0, 1)
                    ' Curves are reduced to chords between consecutive points i and i+1, so n
                    ' points give n-1 segments. The crossings can only be as accurate as those
                    ' points are dense.
                    For i = 1 To Cer.Points.Count - 1
                        Dro.Pt0 = Cer.Points(i)
                        Dro.Pt1 = Cer.Points(i + 1)
                        FrontièreTemporaire.Add(Dro)
                    Next i
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim Clt As CourbeLT = Monter(E, Dessin1.Matrice, Nothing)
                    Dim Dro As New Droite(0, 1)
                    For i = 1 To Clt.Points.Count - 1
                        Dro.Pt0 = Clt.Points(i)
                        Dro.Pt1 = Clt.Points(i + 1)
                        FrontièreTemporaire.Add(Dro)
                    Next i
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim C2 As Bézier = Monter(E, Dessin1.Matrice, Nothing)
                    Dim Dro As New Droite(0, 1)
                    ' The loop bound comes from Lieu.Count, while the points are read through the
                    ' curve's default indexer.
                    For i = 1 To C2.Lieu.Count - 1
                        Dro.Pt0 = C2(i)
                        Dro.Pt1 = C2(i + 1)
                        FrontièreTemporaire.Add(Dro)
                    Next i
            End Select
        Next E
        ' The dialog preselects the radio button whose value equals the current angle. The test is
        ' exact, so an angle outside the six fixed values leaves no button checked.
        Ajustement = New OptionsHachures
        If AngleHachures = -1.0471975511965976 Then Ajustement.RadioButton1.Checked = True
        If AngleHachures = -0.7853981633974483 Then Ajustement.RadioButton2.Checked = True
        If AngleHachures = -0.5235987755982988 Then Ajustement.RadioButton3.Checked = True
        If AngleHachures = 0.5235987755982988 Then Ajustement.RadioButton4.Checked = True
        If AngleHachures = 0.7853981633974483 Then Ajustement.RadioButton5.Checked = True
        If AngleHachures = 1.0471975511965976 Then Ajustement.RadioButton6.Checked = True
        Ajustement.Ecartement.Value = EcartementHachures
        Ajustement.Alluminium.Checked = Allu
        ' Settings change only on OK. Cancelling still hatches, using the previous angle, spacing
        ' and mode.
        If Ajustement.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Ajustement.RadioButton1.Checked = True Then AngleHachures = -1.0471975511965976
            If Ajustement.RadioButton2.Checked = True Then AngleHachures = -0.7853981633974483
            If Ajustement.RadioButton3.Checked = True Then AngleHachures = -0.5235987755982988
            If Ajustement.RadioButton4.Checked = True Then AngleHachures = 0.5235987755982988
            If Ajustement.RadioButton5.Checked = True Then AngleHachures = 0.7853981633974483
            If Ajustement.RadioButton6.Checked = True Then AngleHachures = 1.0471975511965976
            EcartementHachures = Ajustement.Ecartement.Value
            Allu = Ajustement.Alluminium.Checked
        End If
        Ajustement.Dispose()
        Me.Refresh()
        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' A positive angle starts from the left paper edge and any other from the right edge
        ' (LargeurPapier minus CentrageH). Coordinates are divided by EchDessin to get drawing
        ' units.
        If AngleHachures > 0 Then
            C = New Coordonnées(-Dessin1.CentrageH / Dessin1.EchDessin, Dessin1.CentrageV / Dessin1.EchDessin, Dessin1.Profondeur)
        Else
            C = New Coordonnées((Dessin1.LargeurPapier - Dessin1.CentrageH) / Dessin1.EchDessin, Dessin1.CentrageV / Dessin1.EchDessin, Dessin1.Profondeur)
        End If
        ' The hatch line starts slightly behind C and reaches far past it along (cos, sin) of the
        ' angle. Its parameter therefore increases in one direction across the sheet, which lets
        ' the crossings be ordered by it.
        Ha = New Droite(0, 1)
        Ha.Pt0.X = C.X - 1000 * Math.Cos(AngleHachures) / Dessin1.EchDessin
        Ha.Pt0.Y = C.Y - 1000 * Math.Sin(AngleHachures) / Dessin1.EchDessin
        Ha.Pt0.Z = Dessin1.Profondeur
        Ha.Pt1.X = C.X + 1000000.0 * Math.Cos(AngleHachures)
        Ha.Pt1.Y = C.Y + 1000000.0 * Math.Sin(AngleHachures)
        Ha.Pt1.Z = Dessin1.Profondeur
        Surf = 0
        FigureCourante = NouvelleFigure(Géométrie)
        ' The number of passes is the paper diagonal divided by the spacing. For example, a 400 by
        ' 300 sheet with spacing 5 gives 500/5 = 100 lines.
        For p As Integer = 1 To Math.Sqrt((Dessin1.LargeurPapier) ^ 2 + (Dessin1.HauteurPapier) ^ 2) / EcartementHachures
            ' Each pass shifts the line along its normal (sin, -cos) by the spacing in drawing
            ' units. When Allu is set, even-numbered passes move 1.5 times as far, giving
            ' alternating gaps.
            If Allu And p = 2 * Int(p / 2) Then
                Ha.Pt0.X += EcartementHachures * Math.Sin(AngleHachures) * 1.5 / Dessin1.EchDessin
                Ha.Pt0.Y -= EcartementHachures * Math.Cos(AngleHachures) * 1.5 / Dessin1.EchDessin
                Ha.Pt1.X += EcartementHachures * Math.Sin(AngleHachures) * 1.5 / Dessin1.EchDessin
                Ha.Pt1.Y -= EcartementHachures * Math.Cos(AngleHachures) * 1.5 / Dessin1.EchDessin
            Else
                Ha.Pt0.X += EcartementHachures * Math.Sin(AngleHachures) / Dessin1.EchDessin
                Ha.Pt0.Y -= EcartementHachures * Math.Cos(AngleHachures) / Dessin1.EchDessin
                Ha.Pt1.X += EcartementHachures * Math.Sin(AngleHachures) / Dessin1.EchDessin
                Ha.Pt1.Y -= EcartementHachures * Math.Cos(AngleHachures) / Dessin1.EchDessin
            End If
            '----------------------------intersections---------------------------------
            Dim Inter As New Collection
            For Each A As Droite In FrontièreTemporaire
                ' Segment A is Pt0 + y·(r, t) and the hatch line is Pt0 + z·(Pt1 − Pt0). Here s
                ' and u are the negated hatch direction and (v, w) is the offset between the two
                ' start points. Cramer's rule gives y, and a zero determinant r·u − s·t means the
                ' lines are parallel, so that segment is skipped.
                r = A.Pt1.X - A.Pt0.X : s = Ha.Pt0.X - Ha.Pt1.X : t = A.Pt1.Y - A.Pt0.Y
                u = Ha.Pt0.Y - Ha.Pt1.Y : v = Ha.Pt0.X - A.Pt0.X : w = Ha.Pt0.Y - A.Pt0.Y
                If r * u - s * t = 0 Then
                Else
                    y = (v * u - s * w) / (r * u - s * t)
                    ' A crossing counts only if y lies within A's own u0..u1 range. The point is
                    ' then re-expressed as a parameter along the hatch line.
                    If y >= A.u0 And y <= A.u1 Then
                        Uhachure = Ha.Upoint(A.PointU(y))
                        ' Inter stays sorted ascending: a value is inserted before the first
                        ' larger one, or appended if it is larger than all. A value equal to the
                        ' current maximum is dropped, so [1, 3] plus 3 stays [1, 3], while [1, 3,
                        ' 5] plus 3 becomes [1, 3, 3, 5].
                        If Inter.Count = 0 Then
                            Inter.Add(Uhachure)
                        Else
                            For i = 1 To Inter.Count
                                If Uhachure < Inter(i) Then
                                    Inter.Add(Uhachure, , i)
                                    Exit For
                                End If
                            Next i
                            If Uhachure > Inter.Item(Inter.Count) Then Inter.Add(Uhachure)
                        End If
                    End If
                End If
            Next A
            '------------------------------
            For i = 1 To Inter.Count Step 2
                ' Sorted crossings alternate between entering and leaving the outline, so pairs
                ' 1-2, 3-4 and so on are the inside stretches. With an odd count, the last
                ' crossing has no partner and is ignored.
                If i + 1 <= Inter.Count Then
                    Dim Lhachure As New Droite(0, 1)
                    Lhachure.Pt0 = Ha.PointU(Inter.Item(i))
                    Lhachure.Pt1 = Ha.PointU(Inter.Item(i + 1))
                    Lhachure.Visible = True
                    ' The stretch is taken back out of the view frame with Démonter and tied to
                    ' FigureCourante, so every hatch of this run belongs to one figure.
                    Dim lh As Droite = Démonter(Lhachure, Dessin1.Matrice, Nothing)
                    lh.Lien = FigureCourante
                    Géométrie.Add(lh)
                    ' Each stretch counts as a strip of its length times the spacing in drawing
                    ' units. For example, a length of 20 with spacing 5 at scale 1 adds 100.
                    Surf += lh.Longueur * EcartementHachures / Dessin1.EchDessin
                End If
            Next i
            ' DoEvents keeps the form responsive during the sweep. If Contour has been emptied in
            ' the meantime, the sweep stops early.
            Application.DoEvents()
            If Contour.Count = 0 Then Exit For
            Cursor.Current = Windows.Forms.Cursors.WaitCursor : Refresh()
        Next p
        ' Surf is summed in every mode but is reported, truncated by Int, only when Allu is off.
        If Allu = False Then MsgBox("Surface hachurée ~ " & Int(Surf), MsgBoxStyle.OkOnly, Mode)
        Cursor.Current = Windows.Forms.Cursors.Default
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Maps the Droite entries of Contour to pixels and adds them to one GraphicsPath, filling the
    ''' path after each addition. Other entity types are skipped.
    ''' </summary>
    Private Sub Remplir()
        Dim g As Graphics = Dessin1.PictureBox1.CreateGraphics
        Dim path As New GraphicsPath
        Dim Pinceau As New SolidBrush(CouleurParDéfaut)
        Dim D As Droite
        Dim a, b As PointF
        For Each c In Contour
            Select Case c.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    D = Monter(c, Dessin1.Matrice, Nothing)
                    ' Pixel X is X·RapportGlobal + H0 + dH, and pixel Y is V0 minus
                    ' (Y·RapportGlobal + dV), which turns the drawing's upward Y into downward
                    ' pixel rows. For example, RapportGlobal 2, H0 10, dH 0 and X 5 give 20.
                    a = New PointF(D.Pt0.X * Dessin1.RapportGlobal + Dessin1.H0 + Dessin1.dH, Dessin1.V0 - (D.Pt0.Y * Dessin1.RapportGlobal + Dessin1.dV))
                    b = New PointF(D.Pt1.X * Dessin1.RapportGlobal + Dessin1.H0 + Dessin1.dH, Dessin1.V0 - (D.Pt1.Y * Dessin1.RapportGlobal + Dessin1.dV))
                    path.AddLine(a, b)
                    g.FillPath(Pinceau, path)
            End Select
        Next c
        MsgBox("Pause")
        Pinceau.Dispose()
        path.Dispose()
        g.Dispose()
    End Sub
#End Region

#Region "GESTION DES EVENEMENTS"
#Region "TRAIT"
    ''' <summary>
    ''' The help keyword is set on the parent form before printing and on this sheet afterwards.
    ''' </summary>
    Private Sub MnuSortieImprimante_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSortieImprimante.Click
        MenuInitialise()
        Fmère.HelpProvider1.SetHelpKeyword(Fmère, "Imprimer")
        Dessin1.Imprimer()
        HelpProvider1.SetHelpKeyword(Me, "Imprimer")
    End Sub

    Private Sub MnuSortieBitmap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSortieBitmap.Click
        ' This only switches Dessin1 into capture mode and sets Mode; nothing is captured in this
        ' handler.
        Dessin1.ModeCapture = True : Mode = "Capture" : AfficheInfoBulle("Capture d'image (Bitmap)")
        HelpProvider1.SetHelpKeyword(Me, "Image Bitmap")
    End Sub

    Private Sub MnuTrait_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTrait.Select
        MenuInitialise()
        HelpProvider1.SetHelpKeyword(Me, "Trait")
        ' Selecting the Trait menu resets the menu state and stores in Entités the entity names
        ' offered under it.
        Entités = " Droite Courbe de Bézier Courbe MiCô  Cercle"
    End Sub

    Private Sub Planche_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Any runtime error in this handler is skipped, and execution continues with the next
        ' statement.
        On Error Resume Next
        ' A hidden sheet closes without asking. A visible one asks, using its title as the prompt,
        ' and answering No cancels the close.
        If Me.Visible = True Then
            Dim Retour As MsgBoxResult = MsgBox(Dessin1.Titre, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "SUPPRIMER")
            If Retour = vbYes Then
                ' Géométrie is rebuilt without the Cote, Texte, Symbole and Zone entities whose
                ' Tag equals this sheet's Tag. Every other entity is kept, whatever its Tag.
                Dim G2 As New Microsoft.VisualBasic.Collection
                For Each Ent In Géométrie
                    If Ent.GetType.ToString = "Vallevo.ModuleGéométrie+Cote" Or _
                        Ent.GetType.ToString = "Vallevo.ModuleGéométrie+Texte" Or _
                        Ent.GetType.ToString = "Vallevo.ModuleGéométrie+Symbole" Or _
                        Ent.GetType.ToString = "Vallevo.ModuleGéométrie+Zone" Then
                        If Ent.Tag = Me.Tag Then
                        Else
                            G2.Add(Ent)
                        End If
                    Else
                        G2.Add(Ent)
                    End If
                Next Ent
                Géométrie = G2
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub MnuDésactverQuadrillage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDésactverQuadrillage.Click
        Dessin1.CadrillageActif = False : Me.ContextMenu = Nothing
        Me.Refresh()
    End Sub

    Private Sub MnuPasDuQuadrillage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPasDuQuadrillage.Click
        Dim x = Dessin1.EcartementDeGrille
        ' The prompt shows the spacing divided by Unité, and the answer is multiplied back. Val
        ' yields 0 for non-numeric input, so such input, like any negative value, sets the spacing
        ' to 0.
        x = Val(InputBox("Ecartement de la grille", "Quadrillage", x / Unité)) * Unité
        If x <= 0 Then
            Dessin1.EcartementDeGrille = 0
        Else
            ' A grid that is too fine is refused. With LargeurPapier 297 and EchDessin 1, a
            ' spacing of 0.5 gives 594 > 297, so the old spacing stays; Grillager runs either way.
            If Dessin1.LargeurPapier / (x * Dessin1.EchDessin) > 297 Then
                MsgBox("Cette valeur d'écartement est trop petite", MsgBoxStyle.Information, "Quadrillage")
            Else
                Dessin1.EcartementDeGrille = x
            End If
        End If
        Dessin1.Grillager()
        Me.Refresh()
    End Sub

    Private Sub MnuCouleurQuadrillage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCouleurQuadrillage.Click
        ColorDialog1.Color = CouleurLigneRappel
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then CouleurLigneRappel = ColorDialog1.Color : Me.Refresh()
    End Sub

    Private Sub MnuPlancheMarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheMarge.Click
        Dim Reponse As String = InputBox("Largeur de marge", "MARGE", Marge)
        ' Numcara parses the answer, and the margin is clamped to 2..12, so 20 becomes 12 and 1
        ' becomes 2.
        Marge = Numcara(Reponse) : If Marge > 12 Then Marge = 12
        If Marge < 2 Then Marge = 2
        ' Marge is shared, so every Planche among the parent's MDI children redraws its frame, not
        ' only this sheet.
        For Each A As Form In Fmère.MdiChildren
            If A.GetType.ToString = "Vallevo.Planche" Then
                Dim F2 As Planche = A
                F2.Dessin1.Encadrement()
            End If
        Next A
        Me.Refresh()
    End Sub
#End Region

#Region "ZONE (2D)"
    Private Sub MnuZoneCouleur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuZoneCouleur.Click
        AfficheInfoBulle("Couleur")
        ColorDialog1.Color = CouleurParDéfaut
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The chosen colour becomes CouleurImposée; only in Editer mode is it also applied to
            ' Zone1.
            CouleurImposée = ColorDialog1.Color
            If Mode = "Editer" Then
                Zone1.Couleur = CouleurImposée
                ' The entry at Iédit is removed and Zone1 is inserted before the entry that now
                ' holds that index, keeping its place in Géométrie's order.
                Géométrie.Remove(Iédit)
                Géométrie.Add(Zone1, , Iédit)
                PetitPoucet()
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub MenuZone_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuZone.Popup
        ' The opacity and stacking items appear only while a zone is being edited. A Transparence
        ' below 255 counts as transparent, and the separator shows only in the opaque case.
        If Mode = "Editer" Then
            MnuZoneOpaque.Visible = True : MnuZoneTransparent.Visible = True : MnuZoneDessus.Visible = True : MnuZoneDessous.Visible = True
            If Zone1.Transparence < 255 Then
                MnuZoneOpaque.Checked = False : MnuZoneTransparent.Checked = True : Séparateur.Visible = False
            Else
                MnuZoneOpaque.Checked = True : MnuZoneTransparent.Checked = False : Séparateur.Visible = True
            End If
        Else
            MnuZoneOpaque.Visible = False : MnuZoneTransparent.Visible = False : Séparateur.Visible = False
            MnuZoneDessus.Visible = False : MnuZoneDessous.Visible = False
        End If
        HelpProvider1.SetHelpKeyword(Me, "Bouton ZONE (2D)")
    End Sub

    Private Sub MnuZoneOpaque_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuZoneOpaque.Click
        ' 255 is the value MenuZone_Popup treats as opaque. The edited entry is replaced at the
        ' same index.
        Zone1.Transparence = 255
        Géométrie.Remove(Iédit) : Géométrie.Add(Zone1, , Iédit)
        PetitPoucet()
        Me.Refresh()
        Me.ContextMenu = Nothing
    End Sub

    Private Sub MnuZoneTransparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuZoneTransparent.Click
        ' This is the same in-place replacement as the opaque case, with the shared Opacité as the
        ' transparency value.
        Zone1.Transparence = Opacité
        Géométrie.Remove(Iédit) : Géométrie.Add(Zone1, , Iédit)
        PetitPoucet()
        Me.Refresh()
        Me.ContextMenu = Nothing
    End Sub

    Private Sub MnuZoneDessus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuZoneDessus.Click
        ' Without a Before position, the zone is appended and becomes the last entry of Géométrie.
        Géométrie.Remove(Iédit) : Géométrie.Add(Zone1, , Nothing)
        PetitPoucet()
        Refresh()
        Me.ContextMenu = Nothing
    End Sub

    Private Sub MnuZoneDessous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuZoneDessous.Click
        ' Inserting before index 1 makes the zone the first entry of Géométrie.
        Géométrie.Remove(Iédit) : Géométrie.Add(Zone1, , 1)
        PetitPoucet()
        Refresh()
        Me.ContextMenu = Nothing
    End Sub
#End Region

#Region "SYMBOLE"
    Private Sub MenuSymbole_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSymbole.Popup
        ' The first five menu items are reserved for the symbol's texts. All five are hidden, then
        ' one per entry of Ecritures is shown, labelled with that text's Tag.
        For i = 1 To 5
            MenuSymbole.MenuItems(i - 1).Visible = False
        Next i
        For i = 1 To Symbole1.Ecritures.Count
            Dim t As Texte = Symbole1.Ecritures(i)
            MenuSymbole.MenuItems(i - 1).Text = t.Tag : MenuSymbole.MenuItems(i - 1).Visible = True
            SéparSymbole.Visible = True
        Next i
        ' "HV" offers the horizontal item (orientation 0) and the vertical item (−π/2), each
        ' checked only on an exact match. Any other HVA offers the half-turn item instead, hidden
        ' for "HVA" when LienPrincipal has four entries.
        If Symbole1.HVA = "HV" Then
            MnuSymboleHorizontal.Visible = True : MnuSymboleVertical.Visible = True : MnuSymboleSens.Visible = False
            If Symbole1.Orientation = 0 Then
                MnuSymboleHorizontal.Checked = True
            Else
                MnuSymboleHorizontal.Checked = False
            End If
            If Symbole1.Orientation = -Math.PI / 2 Then
                MnuSymboleVertical.Checked = True
            Else
                MnuSymboleVertical.Checked = False
            End If
        Else
            MnuSymboleHorizontal.Visible = False : MnuSymboleVertical.Visible = False : MnuSymboleSens.Visible = True
            If Symbole1.HVA = "HVA" Then
                If Symbole1.LienPrincipal.Count = 4 Then MnuSymboleSens.Visible = False
            End If
        End If
    End Sub

    Private Sub MnuSymboleHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSymboleHorizontal.Click
        Symbole1.Orientation = 0
        ' The selection is reset to an empty collection before Voir shows the updated symbol.
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
    End Sub

    Private Sub MnuSymboleVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSymboleVertical.Click
        Symbole1.Orientation = -Math.PI / 2
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
        Refresh()
    End Sub

    Private Sub MnuSymboleSens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSymboleSens.Click
        ' Adds a half turn, and a result reaching 3π/2 wraps down by 2π. So −π/2 becomes π/2,
        ' which then goes to 3π/2 and wraps back to −π/2, while 0 becomes π and then returns to 0.
        Symbole1.Orientation += Math.PI : If Symbole1.Orientation >= Math.PI * 3 / 2 Then Symbole1.Orientation -= 2 * Math.PI
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
        Refresh()
    End Sub

    Private Sub MnuSymboleCouleur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSymboleCouleur.Click
        ColorDialog1.Color = Color.Black
        ' Color.Empty counts as no colour set, so the dialog starts at black; the new colour is
        ' stored only on OK.
        If Symbole1.Couleur.Equals(Color.Empty) = False Then ColorDialog1.Color = Symbole1.Couleur
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Symbole1.Couleur = ColorDialog1.Color
        End If
    End Sub
#End Region

#Region "TEXTE"
    Private Sub MnuTexteChaine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteChaine.Click
        ' The prompt is prefilled with the current string, and Majuscule forces upper case. Each
        ' double quote then becomes two single quotes before the selection is cleared and Voir
        ' shows the text.
        Chaine = InputBox("Chaine de caractères à écrire", "TEXTE", Texte1.Chaine)
        If Majuscule = True Then Texte1.Chaine = UCase(Chaine) Else Texte1.Chaine = Chaine
        Texte1.Chaine = Texte1.Chaine.Replace("""", "''")
        EntitésSélectionnées = New Microsoft.VisualBasic.Collection
        Voir(Texte1)
    End Sub
#End Region

#End Region


End Class
