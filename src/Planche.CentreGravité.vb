' Handles menu commands of the Planche form: editing the four text lines of Symbole1, finding the
' centre of gravity of a selected outline, and preparing figure assembly and explosion. The menu
' handlers mostly set the shared Mode string, the accepted Entités list and a help keyword, then
' show a tooltip. The work itself is done in CentreDeGravité and AssemblerFigure, which read form
' state such as Contour, Dans, Sauf and Dessin1. CentreDeGravité turns the outline into straight
' segments, sweeps vertical lines across the sheet and averages the inside chords into one point
' added to Géométrie. AssemblerFigure relies on GéométrieNouvelle and FigureCourante, which
' MnuAssemblerFigure_Click prepares.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "Déclarations"
#End Region

#Region "Texte"
    ''' <summary>
    ''' Edits the first entry of Symbole1.Ecritures in the standards editor, then writes the result
    ''' back into the same position and redraws the symbol.
    ''' </summary>
    Private Sub MnuTexte1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexte1.Click
        If Symbole1.Ecritures Is Nothing Then Exit Sub
        Dim Texte1 As ModuleGéométrie.Texte = Symbole1.Ecritures(1)
        Dim Editeur As New EditeurNorme
        Editeur.Initialisation(ChmPath & "\" & "Normalisation.chm", MnuTexte1.Text, Texte1.Chaine)
        If Editeur.ShowDialog() = DialogResult.OK Then Texte1.Chaine = Editeur.Réponse
        ' The substitutions run even when the dialog is cancelled, so the stored text is always
        ' normalised: a double quote becomes two single quotes and every dot becomes a comma.
        Texte1.Chaine = Texte1.Chaine.Replace(Chr(34), "''")
        Texte1.Chaine = Texte1.Chaine.Replace(".", ",")
        ' A Collection cannot replace an item in place, so the entry is removed and added back
        ' before index 1 to keep its position.
        Symbole1.Ecritures.Remove(1)
        Symbole1.Ecritures.Add(Texte1, , 1)
        ' Clearing the selection before Voir means the redraw does not show stale highlighted
        ' entities.
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
    End Sub

    ''' <summary>
    ''' Same as MnuTexte1_Click for entry 2; it does nothing if Ecritures has fewer than 2 items.
    ''' </summary>
    Private Sub MnuTexte2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexte2.Click
        If Symbole1.Ecritures.Count < 2 Then Exit Sub
        HelpProvider1.SetHelpKeyword(Me, MnuTexte2.Text)
        Dim Texte2 As ModuleGéométrie.Texte = Symbole1.Ecritures(2)
        Dim Editeur As New EditeurNorme
        Editeur.Initialisation(ChmPath & "\" & "Normalisation.chm", MnuTexte2.Text, Texte2.Chaine)
        If Editeur.ShowDialog() = DialogResult.OK Then Texte2.Chaine = Editeur.Réponse
        Texte2.Chaine = Texte2.Chaine.Replace(Chr(34), "''")
        Texte2.Chaine = Texte2.Chaine.Replace(".", ",")
        Symbole1.Ecritures.Remove(2)
        Symbole1.Ecritures.Add(Texte2, , 2)
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
    End Sub

    ''' <summary>
    ''' Same edit-and-normalise sequence for entry 3, skipped when there are fewer than 3 entries.
    ''' </summary>
    Private Sub MnuTexte3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexte3.Click
        If Symbole1.Ecritures.Count < 3 Then Exit Sub
        HelpProvider1.SetHelpKeyword(Me, MnuTexte3.Text)
        Dim Texte3 As ModuleGéométrie.Texte = Symbole1.Ecritures(3)
        Dim Editeur As New EditeurNorme
        Editeur.Initialisation(ChmPath & "\" & "Normalisation.chm", MnuTexte3.Text, Texte3.Chaine)
        If Editeur.ShowDialog() = DialogResult.OK Then Texte3.Chaine = Editeur.Réponse
        Texte3.Chaine = Texte3.Chaine.Replace(Chr(34), "''")
        Texte3.Chaine = Texte3.Chaine.Replace(".", ",")
        Symbole1.Ecritures.Remove(3)
        Symbole1.Ecritures.Add(Texte3, , 3)
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
    End Sub

    ''' <summary>
    ''' Same edit-and-normalise sequence for entry 4, skipped when there are fewer than 4 entries.
    ''' </summary>
    Private Sub MnuTexte4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexte4.Click
        If Symbole1.Ecritures.Count < 4 Then Exit Sub
        HelpProvider1.SetHelpKeyword(Me, MnuTexte4.Text)
        Dim Texte4 As ModuleGéométrie.Texte = Symbole1.Ecritures(4)
        Dim Editeur As New EditeurNorme
        Editeur.Initialisation(ChmPath & "\" & "Normalisation.chm", MnuTexte4.Text, Texte4.Chaine)
        If Editeur.ShowDialog() = DialogResult.OK Then Texte4.Chaine = Editeur.Réponse
        Texte4.Chaine = Texte4.Chaine.Replace(Chr(34), "''")
        Texte4.Chaine = Texte4.Chaine.Replace(".", ",")
        Symbole1.Ecritures.Remove(4)
        Symbole1.Ecritures.Add(Texte4, , 4)
        EntitésSélectionnées = New Collection
        Voir(Symbole1)
    End Sub
#End Region

#Region "CentreGravité"
    ''' <summary>
    ''' Arms centre-of-gravity mode and limits selectable entities to the outline kinds that
    ''' CentreDeGravité can turn into segments.
    ''' </summary>
    Private Sub MnuPointCentreGravité_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPointCentreGravité.Click
        Mode = "Centre de gravité"
        HelpProvider1.SetHelpKeyword(Me, "Centre de gravité")
        AfficheInfoBulle("Centre de gravité" & vbCr & "Sélectionner les éléments" & vbCr & "du contour")
        Entités = " Droite Cercle Courbe de Bézier Courbe MiCô "
    End Sub

    ''' <summary>
    ''' Estimates the centroid of the closed area bounded by Contour by scanning it with vertical
    ''' lines. Surf ends up as the summed length of the inside chords; with equal spacing between
    ''' lines, this is proportional to the area.
    ''' </summary>
    Private Sub CentreDeGravité()
        Dim Coord As New ModuleGéométrie.Coordonnées
        Surf = 0
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'création de la géométrie
        Dim Élément As Object
        Dim Géo As New Collection
        For Each Élément In Contour
            ' Types are matched by their exact nested type name ("+" separates the containing
            ' module), so any other element type in Contour adds no segments.
            Select Case Élément.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Géo.Add(ModuleGéométrie.Monter(Élément, Dessin1.Matrice))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim C As ModuleGéométrie.Cercle = ModuleGéométrie.Monter(Élément, Dessin1.Matrice)
                    Dim D As New ModuleGéométrie.Droite(0, 1)
                    ' Each circle, MiCô curve and Bézier is approximated by the chords joining
                    ' point i to point i+1, giving Count-1 segments for Count points.
                    For i As Integer = 1 To C.Points.Count - 1
                        D.Pt0 = C.Points(i)
                        D.Pt1 = C.Points(i + 1)
                        Géo.Add(D)
                    Next
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim C As ModuleGéométrie.CourbeLT = ModuleGéométrie.Monter(Élément, Dessin1.Matrice)
                    Dim D As New ModuleGéométrie.Droite(0, 1)
                    For i As Integer = 1 To C.Points.Count - 1
                        D.Pt0 = C.Points(i)
                        D.Pt1 = C.Points(i + 1)
                        Géo.Add(D)
                    Next
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim C As ModuleGéométrie.Bézier = ModuleGéométrie.Monter(Élément, Dessin1.Matrice)
                    Dim D As New ModuleGéométrie.Droite(0, 1)
                    For i As Integer = 1 To C.Lieu.Count - 1
                        D.Pt0 = C(i)
                        D.Pt1 = C(i + 1)
                        Géo.Add(D)
                    Next
            End Select
        Next
        ' on fait un quadrillage très serré
        Dim Axe As New ModuleGéométrie.Droite(0, 1)
        Axe.Pt0.Y = Dessin1.CentrageV / Dessin1.EchDessin
        Axe.Pt0.Z = Dessin1.Profondeur
        Axe.Pt1.Y = (Dessin1.CentrageV - Dessin1.HauteurPapier) / Dessin1.EchDessin
        Axe.Pt1.Z = Dessin1.Profondeur
        Dim Pts, PtA As ModuleGéométrie.Coordonnées
        Progression.Visible = True
        Progression.Minimum = 0
        ' The bar spans the sheet width in drawing units, and Value is offset by
        ' CentrageH/EchDessin so the first scan line shows as 0.
        Progression.Maximum = ((Dessin1.LargeurPapier - Dessin1.CentrageH) / Dessin1.EchDessin) + (Dessin1.CentrageH / Dessin1.EchDessin)
        ' Scan lines run from the left paper edge to the right one, one drawing unit of paper
        ' apart (1/EchDessin in model units).
        For I1 As Double = -Dessin1.CentrageH / Dessin1.EchDessin To (Dessin1.LargeurPapier - Dessin1.CentrageH) / Dessin1.EchDessin Step 1 / Dessin1.EchDessin
            Progression.Value = I1 + Dessin1.CentrageH / Dessin1.EchDessin
            Axe.Pt0.X = I1
            Axe.Pt1.X = I1
            PtA = New ModuleGéométrie.Coordonnées(I1, 0, Dessin1.Profondeur)
            'recherche des intersections
            Dim ColPts As New Collection
            For Each Droite As ModuleGéométrie.Droite In Géo
                ' The strict comparisons skip vertical segments and crossings that fall exactly on
                ' a segment end.
                If I1 > Droite.Pt0.X And I1 < Droite.Pt1.X Or I1 > Droite.Pt1.X And I1 < Droite.Pt0.X Then
                    ' Linear interpolation along the segment, for example segment (0,0)-(4,2) with
                    ' I1 = 1 gives Y = 0 + 1/4 × 2 = 0.5.
                    PtA.Y = Droite.Pt0.Y + (I1 - Droite.Pt0.X) / (Droite.Pt1.X - Droite.Pt0.X) * (Droite.Pt1.Y - Droite.Pt0.Y)
                    ColPts.Add(PtA)
                End If
                ' DoEvents keeps the form responsive during the long scan; if Contour has been
                ' emptied meanwhile, the scan stops and no point is added.
                Application.DoEvents()
                If Contour.Count = 0 Then GoTo Sortie
            Next
            'traitement el renvoi
            If ColPts.Count <> 0 Then
                Dim U(ColPts.Count - 1) As ModuleGéométrie.Coordonnées
                For i As Integer = 0 To UBound(U)
                    U(i) = ColPts(i + 1)
                Next
                ' The crossings are sorted by increasing Y so that consecutive pairs bound the
                ' parts of the scan line inside the outline.
                For i As Integer = 0 To UBound(U)
                    For i2 As Integer = 0 To UBound(U) - 1
                        If U(i2).Y > U(i2 + 1).Y Then
                            PtA = U(i2 + 1)
                            U(i2 + 1) = U(i2)
                            U(i2) = PtA
                        End If
                    Next
                Next
                ColPts = New Collection
                For i As Integer = 0 To UBound(U)
                    ColPts.Add(U(i))
                Next
                ' Crossings are paired 1-2, 3-4, and so on (even-odd rule); an odd last crossing
                ' is ignored. Each chord adds its length times its midpoint. Example: for a 2×2
                ' square from (0,0) with EchDessin 1, only x = 1 crosses the two horizontal sides,
                ' giving chord length 2 and midpoint (1,1), so the result is (1,1).
                For i As Integer = 1 To ColPts.Count Step 2
                    If Not i + 1 > ColPts.Count Then
                        Dim D As New ModuleGéométrie.Droite(0, 1)
                        D.Pt0 = ColPts(i)
                        D.Pt1 = ColPts(i + 1)
                        'contribution de cette tranche
                        Pts = D.Milieu
                        Dim Lo As Double = D.Longueur
                        Coord.X += Lo * Pts.X
                        Coord.Y += Lo * Pts.Y
                        Surf += Lo
                    End If
                Next
            End If
        Next
        Progression.Visible = False
        ' Skipping when no chord was found also avoids dividing by zero.
        If Surf = 0 Then GoTo Sortie
        Point1 = New ModuleGéométrie.Point3D
        Point1.X = Coord.X / Surf
        Point1.Y = Coord.Y / Surf
        Point1.Z = Dessin1.Profondeur
        ' The accumulation was done on elements passed through Monter with Dessin1.Matrice, so the
        ' result is passed through Démonter with the same matrix before it is stored.
        Point1 = ModuleGéométrie.Démonter(Point1, Dessin1.Matrice)
        Géométrie.Add(Point1)
Sortie:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Progression.Visible = False
    End Sub

#End Region

#Region "Figure"
    ''' <summary>
    ''' Losing focus drops any pending mode, so a later click is not taken as part of an unfinished
    ''' command.
    ''' </summary>
    Private Sub Planche_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Mode = ""
    End Sub
    ''' <summary>
    ''' Before the Figure menu opens, its items are enabled from the current state: Assembler needs
    ''' at least 2 entries in Dans, Modifier and Eclater need at least one figure, and Fusionner
    ''' needs more than one.
    ''' </summary>
    Private Sub MnuFigure_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFigure.Select
        MenuInitialise()
        HelpProvider1.SetHelpKeyword(Me, "Figures")
        Dans = Dessin1.Dans
        Entités = "Point Droite Cercle Courbe de Bézier Courbe MiCô "
        Me.ContextMenu = MenuSélectionner
        If Dans.Count < 2 Then
            MnuAssemblerFigure.Enabled = False
        Else
            MnuAssemblerFigure.Enabled = True
        End If
        Dim N As Integer = NombreFigures()
        If N = 0 Then
            MnuModifierFigure.Enabled = False
            MnuEclaterFigure.Enabled = False
        Else
            MnuModifierFigure.Enabled = True
            MnuEclaterFigure.Enabled = True
        End If
        If N > 1 Then
            MnuFusionnerFigures.Enabled = True
        Else
            MnuFusionnerFigures.Enabled = False
        End If
        CopieMenu(MnuFigure, sender)
    End Sub

    ''' <summary>
    ''' GéométrieNouvelle starts as a list of the same elements as Géométrie, in the same order, so
    ''' the indices returned by Repère match both collections.
    ''' </summary>
    Private Sub MnuAssemblerFigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAssemblerFigure.Click
        Mode = "Assembler une figure"
        'créer une nouvelle géométrie
        GéométrieNouvelle = New Collection
        For Each élément As Object In Géométrie
            GéométrieNouvelle.Add(élément)
        Next
        'on crée une nouvelle figure
        FigureCourante = NouvelleFigure(Géométrie)
        AfficheInfoBulle("Sélectionner les éléments géométriques à assembler")
        HelpProvider1.SetHelpKeyword(Me, "Assembler une figure")
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Handles one pick during assembly: the element found at index Rep is tagged with
    ''' FigureCourante unless its Lien already names another figure.
    ''' </summary>
    Private Sub AssemblerFigure()
        ' A local copy is passed because Repère overwrites it with the kind of entity found, or
        ' "Rien" when nothing was hit, and Entités must keep the full list.
        Dim Entité As String = Entités
        Rep = ModuleGéométrie.Repère(Entité, Où, Près, Sauf, Dans)
        If Entité = "Rien" Then Exit Sub
        Select Case Entité
            Case "Point"
                Point1 = GéométrieNouvelle(Rep)
                ' Lien = 0 means the element belongs to no figure yet; otherwise the message shows
                ' the figure that owns it.
                If Point1.Lien = 0 Then
                    Voir(Point1)
                    Point1.Lien = FigureCourante
                    'on la remplace par la figure
                    GéométrieNouvelle.Remove(Rep)
                    GéométrieNouvelle.Add(Point1, , Rep)
                    Point1 = New ModuleGéométrie.Point3D
                    Sauf.Add(Rep)
                Else
                    MsgBox("Ce point appartient déjà à une autre figure", MsgBoxStyle.Information, "FIGURE " & Point1.Lien)
                End If
            Case "Droite"
                Droite1 = GéométrieNouvelle(Rep)
                If Droite1.Lien = 0 Then
                    Voir(Droite1)
                    Droite1.Lien = FigureCourante
                    'on la remplace par la figure
                    GéométrieNouvelle.Remove(Rep)
                    GéométrieNouvelle.Add(Droite1, , Rep)
                    Droite1 = New ModuleGéométrie.Droite
                    Sauf.Add(Rep)
                Else
                    MsgBox("Cette droite appartient déjà à une autre figure", MsgBoxStyle.Information, "FIGURE " & Droite1.Lien)
                End If
            Case "Cercle"
                Cercle1 = GéométrieNouvelle(Rep)
                If Cercle1.Lien = 0 Then
                    Voir(Cercle1)
                    Cercle1.Lien = FigureCourante
                    'on la remplace par la figure
                    GéométrieNouvelle.Remove(Rep)
                    GéométrieNouvelle.Add(Cercle1, , Rep)
                    Cercle1 = New ModuleGéométrie.Cercle
                    Sauf.Add(Rep)
                Else
                    MsgBox("Ce cercle appartient déjà à une autre figure", MsgBoxStyle.Information, "FIGURE " & Cercle1.Lien)
                End If
            Case "Courbe de Bézier"
                Bézier1 = GéométrieNouvelle(Rep)
                If Bézier1.Lien = 0 Then
                    Voir(Bézier1)
                    Bézier1.Lien = FigureCourante
                    'on la remplace par la figure
                    GéométrieNouvelle.Remove(Rep)
                    GéométrieNouvelle.Add(Bézier1, , Rep)
                    Bézier1 = New ModuleGéométrie.Bézier
                    Sauf.Add(Rep)
                Else
                    MsgBox("Cette courbe appartient déjà à une autre figure", MsgBoxStyle.Information, "FIGURE " & Bézier1.Lien)
                End If
            Case "Courbe MiCô"
                CourbeLT1 = GéométrieNouvelle(Rep)
                If CourbeLT1.Lien = 0 Then
                    Voir(CourbeLT1)
                    CourbeLT1.Lien = FigureCourante
                    'on la remplace par la figure
                    GéométrieNouvelle.Remove(Rep)
                    GéométrieNouvelle.Add(CourbeLT1, , Rep)
                    CourbeLT1 = New ModuleGéométrie.CourbeLT
                    Sauf.Add(Rep)
                Else
                    MsgBox("Cette courbe appartient déjà à une autre figure", MsgBoxStyle.Information, "FIGURE " & CourbeLT1.Lien)
                End If
        End Select
    End Sub

    Private Sub AssemblerContours()

    End Sub

    ''' <summary>
    ''' Arms explode mode and prompts for the figure to break apart.
    ''' </summary>
    Private Sub MnuEclaterFigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEclaterFigure.Click
        Mode = "Eclater une figure"
        AfficheInfoBulle("Sélectionner la figure à éclater")
        HelpProvider1.SetHelpKeyword(Me, "Eclater figure")
        Me.Refresh()
    End Sub
#End Region

#Region "Designer"
#End Region

End Class
