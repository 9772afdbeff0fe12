' Keyboard handling for the drawing form: Escape undoes or abandons, Enter commits the work in
' progress, and the plus, minus and arrow keys zoom and pan. The Escape and Enter branches share
' form-level state: Géométrie holds the drawing's entities, the objects suffixed 1 hold the entity
' being built, Mode selects the active tool, and Traçabilité holds snapshots of Géométrie that
' Escape rolls back to. Each Enter branch that changes Géométrie calls PetitPoucet afterwards.
' Zoom and pan only change the view fields of Dessin1 and then repaint.
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Vallevo.ModuleGlobal
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleBezier
Imports Vallevo.PrimitivesGraphiques
Imports Vallevo.OpenGL
Imports Vallevo.MenuContextuel

Partial Public Class Planche
    Inherits System.Windows.Forms.Form
#Region "Proprietes"

#End Region
#Region "Evènements"

    ''' <summary>
    ''' Reacts to one key press. The Select works on the key code, and the Enter branch then works
    ''' on the current Mode string. The Shift state is stored at the end.
    ''' </summary>
    Private Sub Planche_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                ' Rolls back to the previous snapshot only when more than one exists, so the first
                ' snapshot is never removed. When a selection is active, Escape only clears it and
                ' does not undo.
                If Traçabilité.Count > 1 And EntitésSélectionnées.Count = 0 Then
                    ' VB Collection indices start at 1, so Count is the newest snapshot. After it
                    ' is removed, the new last item is the state to restore.
                    Traçabilité.Remove(Traçabilité.Count)
                    ' Géométrie is rebuilt as a new collection rather than set to the snapshot
                    ' itself. Later Add and Remove calls therefore change only the live drawing
                    ' and leave the stored snapshot collection intact.
                    Géométrie = New Collection
                    Dim G As Collection = Traçabilité(Traçabilité.Count)
                    For i As Integer = 1 To G.Count
                        Géométrie.Add(G(i))
                    Next
                End If
                ' Every entity under construction is replaced by a blank one, so a half-built
                ' line, curve, dimension, text, zone or symbol is dropped. The constructor
                ' arguments match those used when each tool starts afresh.
                Point1 = New Point3D               'on invalide
                Point2 = New Point3D
                Point3 = New Point3D
                Droite1 = New Droite(0, 1)
                Cercle1 = New Cercle(0, 2 * PI)
                Bézier1 = New Bézier(0, 1)
                CourbeLT1 = New CourbeLT(New Collection)
                Cote1 = New Cote
                Texte1 = New Texte
                Zone1 = New Zone
                Symbole1 = New Symbole
                Sauf = New Collection


                ' Any mode whose name contains "Editer", plus the two point-replacement modes,
                ' falls back to plain selection editing. The context menu is removed until
                ' something new is picked.
                If (InStr(Mode, "Editer") > 0) Or (Mode = "Remplacer Point Courbe MiCô") Or (Mode = "Remplacer Point Courbe Bézier") Then
                    Mode = "Editer"
                    HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                    AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                     "Une droite, un cercle, une courbe," & vbCr & _
                                     "une cote, ou un texte" & vbCr & _
                                     "une zone, ou un symbole")
                    Me.ContextMenu = Nothing
                End If

                ' Symbol placement is also abandoned back to the editing mode. The help keyword is
                ' left unchanged here.
                If Mode = "Symbole" Then
                    Mode = "Editer"
                    AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                     "Une droite, un cercle, une courbe," & vbCr & _
                                     "une cote, ou un texte" & vbCr & _
                                     "une zone, ou un symbole")
                    Me.ContextMenu = Nothing
                End If

                ' These two figure-editing steps go back one stage, to choosing the figure again.
                If Mode = "Ajouter/Supprimer" Then Mode = "Figure à Modifier"
                If Mode = "Fusionner figures" Then Mode = "Figure à fusionner"

                ' GéométrieNouvelle is refreshed as a working copy of the restored drawing. The
                ' Enter branches for assembling, modifying and merging figures copy it back into
                ' Géométrie.
                GéométrieNouvelle = New Collection
                For Each ob In Géométrie
                    GéométrieNouvelle.Add(ob)
                Next

                ' Clearing the selection here means the next Escape will perform an undo instead
                ' of a plain deselect.
                EntitésSélectionnées = New Collection

                Me.Refresh()


                ' The contour gathered for zones, hatching or SVG export is dropped, and capture
                ' mode in the drawing control is switched off.
                Contour = New Collection
                Dessin1.ModeCapture = False

            Case Keys.Enter ' pour créer le point suivant, ex quand on hésite entre Zoom et Pan
                Select Case Mode
                    ' Enter ends the curve: the points entered so far become one entity in the
                    ' default colour. A new empty curve and exclusion list are then ready for the
                    ' next one.
                    Case "Courbe MiCô"
                        CourbeLT1.Couleur = CouleurParDéfaut
                        CourbeLT1.Visible = True

                        Géométrie.Add(CourbeLT1)
                        PetitPoucet()
                        Point1 = New Point3D
                        CourbeLT1 = New CourbeLT(New Collection)
                        Sauf = New Collection

                    ' Same finishing sequence for a Bézier curve. The replacement is built from an
                    ' empty point collection, not from the (0, 1) range used by Escape.
                    Case "Courbe de Bézier"
                        Bézier1.Couleur = CouleurParDéfaut
                        Bézier1.Visible = True

                        Géométrie.Add(Bézier1)
                        PetitPoucet()
                        Point1 = New Point3D
                        Bézier1 = New Bézier(New Collection)
                        Sauf = New Collection

                    Case "Cote"
                        ' A dimension with an empty Tag has not been placed yet, so nothing is
                        ' committed and the handler returns early.
                        If Cote1.Tag = "" Then Exit Sub

                        ' The default colour is applied only when none was chosen, so a colour set
                        ' beforehand is kept.
                        If Cote1.Couleur.Equals(Color.Empty) Then
                            Cote1.Couleur = CouleurParDéfaut

                        End If

                        Cote1.Visible = True

                        Géométrie.Add(Cote1)
                        PetitPoucet()
                        Cote1 = New Cote
                        ' The three orientation menu entries are hidden again after a dimension is
                        ' committed.
                        MnuCoteHorizontale.Visible = False
                        MnuCoteVerticale.Visible = False
                        MnuCoteOblique.Visible = False

                    Case "Texte"
                        ' Same rule as for dimensions: an empty Tag means there is no text to
                        ' commit yet.
                        If Texte1.Tag = "" Then Exit Sub

                        If Texte1.Couleur.Equals(Color.Empty) Then
                            Texte1.Couleur = CouleurParDéfaut
                        End If

                        Texte1.Visible = True

                        Géométrie.Add(Texte1)
                        PetitPoucet()

                        Texte1 = New Texte
                    ' Editing replaces the stored entity in place. Removing item Iédit and then
                    ' adding the edited copy before index Iédit puts it back at the same position,
                    ' so indices held elsewhere still point to it.
                    Case "Editer Droite"
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Droite1, , Iédit)
                        PetitPoucet()
                        Mode = "Editer"
                        ' After an edit is committed, the selection context menu is restored and
                        ' the tool returns to choosing the next entity.
                        Me.ContextMenu = MenuSélectionner
                        HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                        AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                         "Une droite, un cercle, une courbe," & vbCr & _
                                         "une cote, ou un texte")

                        Droite1 = New Droite(0, 1)
                    Case "Editer Cercle"
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Cercle1, , Iédit)
                        PetitPoucet()
                        Mode = "Editer"
                        Me.ContextMenu = MenuSélectionner
                        HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                        AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                         "Une droite, un cercle, une courbe," & vbCr & _
                                         "une cote, ou un texte")

                        Cercle1 = New Cercle(0, 2 * PI)
                    ' Valider is called on the edited curve before it is stored back.
                    Case "Editer Courbe MiCô"
                        CourbeLT1.Visible = True
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        PetitPoucet()
                        Mode = "Editer"
                        Me.ContextMenu = MenuSélectionner
                        HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                        AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                         "Une droite, un cercle, une courbe," & vbCr & _
                                         "une cote, ou un texte")

                        CourbeLT1 = New CourbeLT(New Collection)
                    Case "Editer Courbe Bézier"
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
                    Case "Editer texte"
                        Texte1.Visible = True
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Texte1, , Iédit)
                        PetitPoucet()
                        Mode = "Editer"
                        Me.ContextMenu = MenuSélectionner
                        HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                        AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                         "Une droite, un cercle, une courbe," & vbCr & _
                                         "une cote, ou un texte")

                        Texte1 = New Texte
                    Case "Editer cote"
                        Cote1.Visible = True
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Cote1, , Iédit)
                        PetitPoucet()
                        Mode = "Editer"
                        Me.ContextMenu = MenuSélectionner
                        HelpProvider1.SetHelpKeyword(Me, "Editer un élément graphique en 2D")
                        AfficheInfoBulle("EDITER: Sélectionner" & vbCr & _
                                         "Une droite, un cercle, une courbe," & vbCr & _
                                         "une cote, ou un texte")

                        Cote1 = New Cote

                    ' Hides, without deleting, the entities listed by Dessin1.Dans. An entity is
                    ' hidden only if its short type label appears in the Entités filter string. It
                    ' is swapped back in at the same index, so its position is kept.
                    Case "Effacer"
                        Dim E1 As String
                        For Each i As Integer In Dessin1.Dans
                            Dim ob As Object = Géométrie(i)
                            E1 = ob.GetType.ToString

                            ' The full .NET type name of a nested class is Module+Class, so each
                            ' known type is turned into the French label used in Entités. InStr
                            ' checks for a substring: for example, an Entités value of "Droite
                            ' Cercle" matches a line or a circle but not a text.
                            If E1 = "Vallevo.ModuleGéométrie+Point3D" Then E1 = "Point"
                            If E1 = "Vallevo.ModuleGéométrie+Droite" Then E1 = "Droite"
                            If E1 = "Vallevo.ModuleGéométrie+Cercle" Then E1 = "Cercle"
                            If E1 = "Vallevo.ModuleGéométrie+Bézier" Then E1 = "Courbe de Bézier"
                            If E1 = "Vallevo.ModuleGéométrie+CourbeLT" Then E1 = "Courbe MiCô"
                            If E1 = "Vallevo.ModuleGéométrie+Texte" Then E1 = "Texte"
                            If E1 = "Vallevo.ModuleGéométrie+Cote" Then E1 = "Cote"
                            If E1 = "Vallevo.ModuleGéométrie+Zone" Then E1 = "Zone"
                            If E1 = "Vallevo.ModuleGéométrie+Symbole" Then E1 = "Symbole"
                            If InStr(Entités, E1) > 0 Then
                                ob.Visible = False
                                Géométrie.Remove(i)
                                Géométrie.Add(ob, , i)
                            End If
                        Next

                        PetitPoucet()

                    ' The reverse of Effacer: entities whose indices are in Effacés are made
                    ' visible again, using the same type filter and the same in-place swap.
                    Case "Rappeler"
                        Dim E1 As String
                        For Each i As Integer In Effacés
                            Dim ob As Object = Géométrie(i)
                            E1 = ob.GetType.ToString

                            If E1 = "Vallevo.ModuleGéométrie+Point3D" Then E1 = "Point"
                            If E1 = "Vallevo.ModuleGéométrie+Droite" Then E1 = "Droite"
                            If E1 = "Vallevo.ModuleGéométrie+Cercle" Then E1 = "Cercle"
                            If E1 = "Vallevo.ModuleGéométrie+Bézier" Then E1 = "Courbe de Bézier"
                            If E1 = "Vallevo.ModuleGéométrie+CourbeLT" Then E1 = "Courbe MiCô"
                            If E1 = "Vallevo.ModuleGéométrie+Texte" Then E1 = "Texte"
                            If E1 = "Vallevo.ModuleGéométrie+Cote" Then E1 = "Cote"
                            If E1 = "Vallevo.ModuleGéométrie+Zone" Then E1 = "Zone"
                            If E1 = "Vallevo.ModuleGéométrie+Symbole" Then E1 = "Symbole"
                            If InStr(Entités, E1) > 0 Then
                                ob.Visible = True
                                Géométrie.Remove(i)
                                Géométrie.Add(ob, , i)
                            End If
                        Next

                        PetitPoucet()

                    ' Deletes for good by building a new collection. An object is dropped only
                    ' when three things hold: it is hidden, its type label is in Entités, and its
                    ' index is in Effacés. Otherwise it is kept. Indices of all later entities
                    ' shift down as a result.
                    Case "Supprimer"
                        Dim Test As Boolean
                        Dim E1 As String

                        Dim Géom As New Collection

                        For i As Integer = 1 To Géométrie.Count

                            Test = False
                            ' Test records whether index i is among the erased indices. The whole
                            ' Effacés list is scanned for each entity.
                            For Each j As Integer In Effacés
                                If i = j Then Test = True
                            Next

                            Dim ob As Object = Géométrie(i)
                            E1 = ob.GetType.ToString

                            If E1 = "Vallevo.ModuleGéométrie+Point3D" Then E1 = "Point"
                            If E1 = "Vallevo.ModuleGéométrie+Droite" Then E1 = "Droite"
                            If E1 = "Vallevo.ModuleGéométrie+Cercle" Then E1 = "Cercle"
                            If E1 = "Vallevo.ModuleGéométrie+Bézier" Then E1 = "Courbe de Bézier"
                            If E1 = "Vallevo.ModuleGéométrie+CourbeLT" Then E1 = "Courbe MiCô"
                            If E1 = "Vallevo.ModuleGéométrie+Texte" Then E1 = "Texte"
                            If E1 = "Vallevo.ModuleGéométrie+Cote" Then E1 = "Cote"
                            If E1 = "Vallevo.ModuleGéométrie+Zone" Then E1 = "Zone"
                            If E1 = "Vallevo.ModuleGéométrie+Symbole" Then E1 = "Symbole"

                            If ob.Visible Or (InStr(Entités, E1) = 0) Or Test = False Then Géom.Add(ob)
                        Next

                        Géométrie = Géom

                        PetitPoucet()

                    ' Applies Déplacement1 to the entities in Dans and then to those in Effacés.
                    ' Only seven types are mapped to labels here; a text or dimension keeps its
                    ' full type name and is moved only if Entités contains that name.
                    Case "Déplacer"

                        Dim E1 As String
                        For Each i As Integer In Dans
                            Dim ob As Object = Géométrie(i)
                            E1 = ob.GetType.ToString

                            If E1 = "Vallevo.ModuleGéométrie+Point3D" Then E1 = "Point"
                            If E1 = "Vallevo.ModuleGéométrie+Droite" Then E1 = "Droite"
                            If E1 = "Vallevo.ModuleGéométrie+Cercle" Then E1 = "Cercle"
                            If E1 = "Vallevo.ModuleGéométrie+Bézier" Then E1 = "Courbe de Bézier"
                            If E1 = "Vallevo.ModuleGéométrie+CourbeLT" Then E1 = "Courbe MiCô"
                            If E1 = "Vallevo.ModuleGéométrie+Zone" Then E1 = "Zone"
                            If E1 = "Vallevo.ModuleGéométrie+Symbole" Then E1 = "Symbole"

                            If InStr(Entités, E1) > 0 Then
                                ' When Copie is set, the object is also appended at the end before
                                ' the transformation, and the transformed object is swapped back
                                ' in at index i.
                                If Copie Then Géométrie.Add(ob)

                                Transformer(ob, Déplacement1)
                                Géométrie.Remove(i)
                                Géométrie.Add(ob, , i)
                            End If
                        Next

                        For Each i As Integer In Effacés
                            Dim ob As Object = Géométrie(i)
                            E1 = ob.GetType.ToString

                            If E1 = "Vallevo.ModuleGéométrie+Point3D" Then E1 = "Point"
                            If E1 = "Vallevo.ModuleGéométrie+Droite" Then E1 = "Droite"
                            If E1 = "Vallevo.ModuleGéométrie+Cercle" Then E1 = "Cercle"
                            If E1 = "Vallevo.ModuleGéométrie+Bézier" Then E1 = "Courbe de Bézier"
                            If E1 = "Vallevo.ModuleGéométrie+CourbeLT" Then E1 = "Courbe MiCô"
                            If E1 = "Vallevo.ModuleGéométrie+Zone" Then E1 = "Zone"
                            If E1 = "Vallevo.ModuleGéométrie+Symbole" Then E1 = "Symbole"

                            If InStr(Entités, E1) > 0 Then
                                If Copie Then Géométrie.Add(ob)

                                Transformer(ob, Déplacement1)
                                Géométrie.Remove(i)
                                Géométrie.Add(ob, , i)
                            End If
                        Next

                        PetitPoucet()

                    ' Hatching and the centre-of-gravity calculation both work on the gathered
                    ' contour. Contour and Sauf are then cleared so the next selection starts
                    ' empty.
                    Case "Hachures"
                        Hachurer()
                        Contour = New Collection
                        Sauf = New Collection
                        PetitPoucet()

                    Case "Centre de gravité"
                        CentreDeGravité()
                        Contour = New Collection
                        Sauf = New Collection
                        PetitPoucet()
                    Case "Interface SVG"
                        ' Export needs at least one contour segment. With an empty contour, Enter
                        ' falls through to the refresh only.
                        If Contour.Count = 0 Then Exit Select
                        Dim DialogueSVG As New SaveFileDialog
                        AfficheInfoBulle("Interface graphique vectoriel")
                        HelpProvider1.SetHelpKeyword(Me, _
                                "Sortie interface SVG")
                        ' The dialog opens in the parent form's last folder, with its root name
                        ' proposed as the file name.
                        DialogueSVG.InitialDirectory = Fmère.DernierChemin
                        DialogueSVG.FileName = Fmère.Racine
                        DialogueSVG.Title = "ENREGISTRER DES CONTOURS VECTORISES"
                        DialogueSVG.Filter = "Fichiers de graphique vectoriel (*.svg)|*.svg"
                        If DialogueSVG.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' The file is written only if its extension is exactly ".svg". Any
                            ' other name shows an error and writes nothing. Contour, exclusions
                            ' and selection are cleared whether the export succeeded or not.
                            If System.IO.Path.GetExtension(DialogueSVG.FileName) = ".svg" Then
                                InterfaceSVG(DialogueSVG.FileName)
                            Else
                                MsgBox(System.IO.Path.GetFileName(DialogueSVG.FileName) & vbCr & "Nom de fichier incorrect" & vbCr & "(extension .SVG attendue)", MsgBoxStyle.Critical, "FICHIER")
                            End If
                        End If
                        DialogueSVG.Dispose()
                        Contour = New Collection
                        Sauf = New Collection
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                    Case "Zone"
                        ' A zone needs a non-empty contour. Its colour is either the imposed
                        ' colour or the average of the segment colours.
                        If Contour.Count = 0 Then Exit Select

                        If CouleurImposée.Equals(Color.Empty) Then
                            CouleurContour = Color.FromArgb(0, 0, 0)

                            ' Each channel adds the segment's component divided by the segment
                            ' count, capped at 255, and is converted to Byte at every step. For
                            ' example, three segments with red 100 give 33.33 (stored as 33), then
                            ' 66.33 (66), then 99.33 (99). The average therefore comes out at 99,
                            ' not 100.
                            For Each Segment In Contour
                                Dim R As Double = CouleurContour.R + Segment.Couleur.R / Contour.Count
                                If R > 255 Then R = 255
                                Dim G As Double = CouleurContour.G + Segment.Couleur.G / Contour.Count
                                If G > 255 Then G = 255
                                Dim B As Double = CouleurContour.B + Segment.Couleur.B / Contour.Count
                                If B > 255 Then B = 255

                                CouleurContour = Color.FromArgb(CByte(R), CByte(G), CByte(B))
                            Next

                        Else
                            CouleurContour = CouleurImposée
                        End If

                        ' The zone is built from the contour turned into a closed outline by
                        ' ContourZone. It uses the chosen colour, visible set to True, the current
                        ' opacity and the form's Tag.
                        Zone1 = New Zone(ContourZone(Contour, Dessin1), CouleurContour, True, Opacité, Me.Tag)
                        Géométrie.Add(Zone1)

                        PetitPoucet()
                        Zone1 = New Zone
                        Contour = New Collection
                        Sauf = New Collection
                        ' Resetting the imposed colour means the next zone will average its
                        ' segment colours unless a colour is imposed again.
                        CouleurImposée = Color.Empty

                    Case "Symbole"
                        ' A symbol whose tolerance text still reads zero is refused with a
                        ' message, and nothing is added.
                        For Each EcrituresDuSymbole As Texte In Symbole1.Ecritures
                            If EcrituresDuSymbole.Chaine = "0,000" Then
                                MsgBox("L'intervale de tolérance est nul" & vbCr & "Utiliser le menu contextuel (click droit)" & vbCr & "pour documenter sa valeur", MsgBoxStyle.Information, "ATTENTION")
                                Exit Sub
                            End If
                        Next

                        Géométrie.Add(Symbole1)
                        PetitPoucet()
                        ' A fresh copy of the last clicked template symbol is prepared, so Enter
                        ' again places another symbol of the same kind.
                        Symbole1 = New Symbole(Symboles(ISymboleCliqué))

                    Case "Assembler une figure"
                        ' Géométrie is replaced with the working copy built while assembling, and
                        ' a figure is then created from it. The refresh comes before
                        ' NouvelleFigure, so the drawing is repainted first.
                        Géométrie = New Collection
                        For Each ob In GéométrieNouvelle
                            Géométrie.Add(ob)
                        Next
                        PetitPoucet()
                        Me.Refresh()
                        FigureCourante = NouvelleFigure(Géométrie)
                        Sauf = New Collection

                    Case "Eclater une figure"
                        EclaterFigure(FigureCourante)

                    ' Ends adding to or removing from a figure: the working copy becomes the
                    ' drawing and the tool returns to choosing a figure.
                    Case "Ajouter/Supprimer"
                        Mode = "Figure à Modifier"
                        Géométrie = New Collection
                        For Each ob In GéométrieNouvelle
                            Géométrie.Add(ob)
                        Next
                        PetitPoucet()
                        Me.Refresh()

                    ' Ends a merge in the same way, returning to choosing a figure to merge.
                    Case "Fusionner figures"
                        Mode = "Figure à fusionner"
                        Géométrie = New Collection
                        For Each ob In GéométrieNouvelle
                            Géométrie.Add(ob)
                        Next
                        PetitPoucet()
                        Me.Refresh()
                End Select

                ' Repaints after every Enter branch, including those that did nothing.
                Me.Refresh()

            Case Keys.Add
                ' Zooms in by 10% around the centre of the picture box. Each origin moves away
                ' from the centre by the factor: with a width of 800 and H0 at 100, H0 becomes 400
                ' + (100 − 400) × 1.1 = 70. The pan offsets dH and dV are scaled by the same
                ' factor so the view stays consistent.
                Dim ÉchZoom As Double = 1.1
                Dessin1.dH *= ÉchZoom
                Dessin1.dV *= ÉchZoom
                Dessin1.H0 = Dessin1.PictureBox1.Width / 2 + (Dessin1.H0 - Dessin1.PictureBox1.Width / 2) * ÉchZoom
                Dessin1.V0 = Dessin1.PictureBox1.Height / 2 + (Dessin1.V0 - Dessin1.PictureBox1.Height / 2) * ÉchZoom
                Dessin1.Zoom *= ÉchZoom
                ' RapportGlobal must be recomputed after every zoom change because it is the
                ' product of drawing scale, screen scale and zoom.
                Dessin1.RapportGlobal = Dessin1.EchDessin * Dessin1.EchEcran * Dessin1.Zoom
                Me.Refresh()
            Case Keys.Subtract
                ' Zooms out by the inverse factor, so one zoom-in followed by one zoom-out returns
                ' to the same zoom apart from rounding.
                Dim ÉchZoom As Double = 1 / 1.1
                Dessin1.dH *= ÉchZoom
                Dessin1.dV *= ÉchZoom
                Dessin1.H0 = Dessin1.PictureBox1.Width / 2 + (Dessin1.H0 - Dessin1.PictureBox1.Width / 2) * ÉchZoom
                Dessin1.V0 = Dessin1.PictureBox1.Height / 2 + (Dessin1.V0 - Dessin1.PictureBox1.Height / 2) * ÉchZoom
                Dessin1.Zoom *= ÉchZoom

                ' Zoom is never allowed below 1. At that point the pan is cleared and the origin
                ' is set back to the centring values scaled to the screen, which restores the
                ' full-sheet view.
                If Dessin1.Zoom < 1 Then
                    Dessin1.Zoom = 1 : Dessin1.dH = 0 : Dessin1.dV = 0
                    Dessin1.H0 = Dessin1.CentrageH * Dessin1.EchEcran
                    Dessin1.V0 = Dessin1.CentrageV * Dessin1.EchEcran
                End If

                Dessin1.RapportGlobal = Dessin1.EchDessin * Dessin1.EchEcran * Dessin1.Zoom
                Me.Refresh()
            ' With Shift, this key gives "+" on common layouts, so it repeats the zoom-in of the
            ' numeric-keypad plus key.
            Case Keys.Oemplus
                If e.Shift Then
                    Dim ÉchZoom As Double = 1.1
                    Dessin1.dH *= ÉchZoom
                    Dessin1.dV *= ÉchZoom
                    Dessin1.H0 = Dessin1.PictureBox1.Width / 2 + (Dessin1.H0 - Dessin1.PictureBox1.Width / 2) * ÉchZoom
                    Dessin1.V0 = Dessin1.PictureBox1.Height / 2 + (Dessin1.V0 - Dessin1.PictureBox1.Height / 2) * ÉchZoom
                    Dessin1.Zoom *= ÉchZoom
                    Dessin1.RapportGlobal = Dessin1.EchDessin * Dessin1.EchEcran * Dessin1.Zoom
                    Me.Refresh()
                End If
            ' Without Shift, the 6 key on a French AZERTY layout types "-", so it repeats the
            ' numeric-keypad zoom-out, including the limit at 1.
            Case Keys.D6
                If Not e.Shift Then
                    Dim ÉchZoom As Double = 1 / 1.1
                    Dessin1.dH *= ÉchZoom
                    Dessin1.dV *= ÉchZoom
                    Dessin1.H0 = Dessin1.PictureBox1.Width / 2 + (Dessin1.H0 - Dessin1.PictureBox1.Width / 2) * ÉchZoom
                    Dessin1.V0 = Dessin1.PictureBox1.Height / 2 + (Dessin1.V0 - Dessin1.PictureBox1.Height / 2) * ÉchZoom
                    Dessin1.Zoom *= ÉchZoom

                    If Dessin1.Zoom < 1 Then
                        Dessin1.Zoom = 1 : Dessin1.dH = 0 : Dessin1.dV = 0
                        Dessin1.H0 = Dessin1.CentrageH * Dessin1.EchEcran
                        Dessin1.V0 = Dessin1.CentrageV * Dessin1.EchEcran
                    End If

                    Dessin1.RapportGlobal = Dessin1.EchDessin * Dessin1.EchEcran * Dessin1.Zoom
                    Me.Refresh()
                End If
            ' Arrow keys pan the view by 10 units per press in dV or dH. The geometry itself is
            ' not changed.
            Case Keys.Up
                Dessin1.dV += 10
                Me.Refresh()
            Case Keys.Down
                Dessin1.dV -= 10
                Me.Refresh()
            Case Keys.Right
                Dessin1.dH += 10
                Me.Refresh()
            Case Keys.Left
                Dessin1.dH -= 10
                Me.Refresh()
        End Select

        ' The Shift state is kept for use outside this handler. The early Exit Sub returns in the
        ' dimension, text and symbol branches skip this line.
        Shift = e.Shift
    End Sub
#End Region
End Class
