' Handles the Edit, Print, properties, test, SVG-output and tutorial commands of the Planche form,
' and scans the geometry collection by the Lien number each entity carries. VoirFigure,
' NombreFigures and FigureMax walk Géométrie or a given collection, pick out points, lines,
' circles, Bézier curves and CourbeLT entities by their runtime type name, and read Lien. The
' command handlers mostly set the shared Mode and Entités strings and attach MenuSélectionner,
' while VoirPropriétés uses Entités as its pick filter. ProcédureDidactique repeatedly calls
' AffichageDidactique, which shows one numbered tutorial screen at a time, until Mode leaves
' "Didactique".
Option Strict Off

Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing



Partial Public Class Planche
    Inherits System.Windows.Forms.Form

#Region "Variables"

    'Contiennent les arguments des fonctions retournant une valeur
#End Region

    ''' <summary>
    ''' Appends to EntitésSélectionnées every entity of Géom whose Lien equals Identificateur, then
    ''' redraws Dessin1. The collection is not cleared first, so earlier selections stay and a
    ''' second call with the same number adds the same entities again. Entities of any type not
    ''' listed in the Select Case are skipped. Point1, Droite1, Cercle1, Bézier1 and CourbeLT1 are
    ''' form-level fields reused as scratch variables, and each one is reset right after its test.
    ''' </summary>
    Private Sub VoirFigure(ByVal Identificateur As Long, ByVal Géom As Collection)
        ' Cherche dans une liste l'identificateur et 
        ' copie l'entité dans la liste des entités sélectionnées
        For Each Entité In Géom

            ' Types are matched on the full name from GetType.ToString, where "+" marks a type
            ' nested in ModuleGéométrie. Renaming the namespace, the module or a nested type
            ' silently stops the matching instead of causing a compile error.
            Select Case Entité.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Point1 = DirectCast(Entité, Point3D)
                    If Point1.Lien = Identificateur Then
                        EntitésSélectionnées.Add(Entité)
                    End If
                    Point1 = Nothing
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = DirectCast(Entité, Droite)
                    If Droite1.Lien = Identificateur Then
                        EntitésSélectionnées.Add(Entité)
                    End If
                    Droite1 = New Droite(0, 1)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = DirectCast(Entité, Cercle)
                    If Cercle1.Lien = Identificateur Then
                        EntitésSélectionnées.Add(Entité)
                    End If
                    Cercle1 = Nothing
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = DirectCast(Entité, Bézier)
                    If Bézier1.Lien = Identificateur Then
                        EntitésSélectionnées.Add(Entité)
                    End If
                    Bézier1 = Nothing
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    CourbeLT1 = DirectCast(Entité, CourbeLT)
                    If CourbeLT1.Lien = Identificateur Then
                        EntitésSélectionnées.Add(Entité)
                    End If
                    CourbeLT1 = Nothing

            End Select
        Next
        ' Redraws once after the whole scan, not for each match.
        Dessin1.Refresh()
    End Sub

    ''' <summary>
    ''' Counts the distinct positive Lien values found among the five handled entity types in
    ''' Géométrie. Example: Liens 0, 2, 2, 5 give Groupe = {2, 5}, so the result is 2. Entities with
    ''' Lien 0 or below belong to no figure and are ignored. With an empty Géométrie the result is
    ''' 0.
    ''' </summary>
    Private Function NombreFigures() As Integer
        ' Numérotation des figures complètes
        Dim Groupe As New Collection
        Dim Confirm As Boolean
        For Each Entité In Géométrie
            ' Confirm must be set back to True for each entity, or a duplicate found earlier would
            ' block later new numbers.
            Confirm = True
            Select Case Entité.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Point1 = DirectCast(Entité, Point3D)
                    If Point1.Lien > 0 Then
                        ' Microsoft.VisualBasic.Collection is 1-based, so the scan runs from 1 to
                        ' Count. This linear search keeps Groupe free of duplicates, at a cost
                        ' that grows with entities times distinct figures.
                        For I As Long = 1 To Groupe.Count
                            If Point1.Lien = Groupe(I) Then
                                Confirm = False
                            End If
                        Next
                        If Confirm = True Then Groupe.Add(Point1.Lien)
                    End If
                    Point1 = Nothing
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = DirectCast(Entité, Droite)
                    If Droite1.Lien > 0 Then
                        For I As Long = 1 To Groupe.Count
                            If Droite1.Lien = Groupe(I) Then
                                Confirm = False
                            End If
                        Next
                        If Confirm = True Then Groupe.Add(Droite1.Lien)
                    End If
                    Droite1 = New Droite(0, 1)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = DirectCast(Entité, Cercle)
                    If Cercle1.Lien > 0 Then
                        For I As Long = 1 To Groupe.Count
                            If Cercle1.Lien = Groupe(I) Then
                                Confirm = False
                            End If
                        Next
                        If Confirm = True Then Groupe.Add(Cercle1.Lien)
                    End If
                    Cercle1 = Nothing
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = DirectCast(Entité, Bézier)
                    If Bézier1.Lien > 0 Then
                        For I As Long = 1 To Groupe.Count
                            If Bézier1.Lien = Groupe(I) Then
                                Confirm = False
                            End If
                        Next
                        If Confirm = True Then Groupe.Add(Bézier1.Lien)
                    End If
                    Bézier1 = Nothing
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    CourbeLT1 = DirectCast(Entité, CourbeLT)
                    If CourbeLT1.Lien > 0 Then
                        For I As Long = 1 To Groupe.Count
                            If CourbeLT1.Lien = Groupe(I) Then
                                Confirm = False
                            End If
                        Next
                        If Confirm = True Then Groupe.Add(CourbeLT1.Lien)
                    End If
                    CourbeLT1 = Nothing
            End Select
        Next
        ' The count of distinct numbers differs from FigureMax when numbering has gaps. Liens {2,
        ' 5} give a count of 2 but a maximum of 5.
        Return Groupe.Count
    End Function

    ''' <summary>
    ''' Returns the highest Lien among the handled entity types, starting from 0. Example: Liens 3,
    ''' 7, 1 give 7. An empty collection, or one with no positive Lien, returns 0.
    ''' </summary>
    Private Function FigureMax() As Integer
        ' Numéro maxi de figure
        Dim FigMax As Integer = 0
        For Each Entité In Géométrie
            Select Case Entité.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Point1 = DirectCast(Entité, Point3D)
                    If Point1.Lien > FigMax Then
                        FigMax = Point1.Lien
                    End If
                    Point1 = Nothing
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = DirectCast(Entité, Droite)
                    If Droite1.Lien > FigMax Then
                        FigMax = Droite1.Lien
                    End If
                    Droite1 = New Droite(0, 1)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = DirectCast(Entité, Cercle)
                    If Cercle1.Lien > FigMax Then
                        FigMax = Cercle1.Lien
                    End If
                    Cercle1 = Nothing
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = DirectCast(Entité, Bézier)
                    If Bézier1.Lien > FigMax Then
                        FigMax = Bézier1.Lien
                    End If
                    Bézier1 = Nothing
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    CourbeLT1 = DirectCast(Entité, CourbeLT)
                    If CourbeLT1.Lien > FigMax Then
                        FigMax = CourbeLT1.Lien
                    End If
                    CourbeLT1 = Nothing
            End Select
        Next
        Return FigMax
    End Function

    ''' <summary>
    ''' Runs when the Edit menu is highlighted. It refreshes the menu state, drops any context menu
    ''' and points F1 help at the "Editer" topic before adjusting Paste.
    ''' </summary>
    Private Sub MnuEditer_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEditer.Select

        MenuInitialise()
        Me.ContextMenu = Nothing ' Cancel the local menu..
        HelpProvider1.SetHelpKeyword(Me, "Editer") ' Set help topic

        ' Griser la commande Coller si le presse papier ne contient pas "CopieAcoller"
        If My.Computer.Clipboard.ContainsData("CopieAcoller") Then
            ' Paste is enabled only when the clipboard holds the custom "CopieAcoller" format, so
            ' ordinary text on the clipboard leaves it greyed out.
            Me.MnuColler.Enabled = True
        Else
            Me.MnuColler.Enabled = False
        End If
        ' Called last, after Paste's Enabled state is set, so CopieMenu receives the menu in its
        ' updated state.
        CopieMenu(MnuEditer, sender)
    End Sub

    Private Sub MnuEditerPropriétés_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MnuEditerPropriétés.Click

        ' This click edits nothing. It switches Mode to "Propriétés", sets the kinds that may be
        ' picked and attaches the selection menu, whose choice then narrows them.
        Mode = "Propriétés"
        ' VoirPropriétés later copies this string and passes it to Repère as the list of kinds a
        ' click may pick.
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Cercle Cote Texte Zone Symbole"
        Me.ContextMenu = Me.MenuSélectionner
        AfficheInfoBulle("PROPRITES D'UN ELEMENT GRAPHIQUE" & Chr(13) & _
                         "Sélectionner un point, une droite, un cercle," & Chr(13) & _
                         "une courbe, un texte, une cote," & Chr(13) & _
                         " un symbole, ou une zone")
        HelpProvider1.SetHelpKeyword(Me, "Propriétés")
    End Sub

    ''' <summary>
    ''' Picks the entity nearest the click among the kinds in Entités and opens a modal
    ''' FeuillePropriétés on it, passing the view matrix and drawing scale. If Repère reports
    ''' "Rien", it falls back to the clicked zone when IZoneCliquée is positive. Otherwise it does
    ''' nothing.
    ''' </summary>
    Private Sub VoirPropriétés()

        ' A local copy is passed to Repère, so Entités stays as it is whatever Repère does with
        ' its first argument.
        Dim Sélection As String = Entités
        Rep = ModuleGéométrie.Repère(Sélection, Où, Près, Nothing, Dans)
        Dessin1.Refresh()

        ' The outcome is read from Sélection after the call, and Rep is used as an index into
        ' Géométrie only in this branch.
        If Sélection <> "Rien" Then
            ' Sélection des propriétés
            Dim FeuillePropriétés As New FeuillePropriétés
            FeuillePropriétés.Objet = Géométrie(Rep)
            FeuillePropriétés.Matrice = Dessin1.Matrice
            FeuillePropriétés.Echelle = Dessin1.EchDessin

            Voir(Géométrie(Rep))

            ' Places the dialog 20 pixels in from the form's right edge.
            FeuillePropriétés.Left = Me.Width - (FeuillePropriétés.Width + 20)
            ' Height difference / 2 yields a Double that Option Strict Off converts implicitly to
            ' Integer with banker's rounding. Example: form 700, dialog 301 gives 399 / 2 = 199.5,
            ' which rounds to 200.
            FeuillePropriétés.Top = (Me.Height - FeuillePropriétés.Height) / 2

            ' Execution blocks here until the dialog closes, and Dispose then frees it because
            ' ShowDialog does not.
            FeuillePropriétés.ShowDialog()
            FeuillePropriétés.Dispose()

            ' Replacing the collection removes whatever Voir highlighted, and the Refresh below
            ' redraws without it.
            EntitésSélectionnées = New Collection
            Me.Refresh()
        Else
            ' Same dialog sequence as above, but for the zone stored in IZoneCliquée. A value of 0
            ' or below means no zone and opens nothing.
            If IZoneCliquée > 0 Then
                ' Sélection des propriétés
                Dim FeuillePropriétés As New FeuillePropriétés
                FeuillePropriétés.Objet = Géométrie(IZoneCliquée)
                FeuillePropriétés.Matrice = Dessin1.Matrice
                FeuillePropriétés.Echelle = Dessin1.EchDessin

                Voir(Géométrie(IZoneCliquée))

                FeuillePropriétés.Left = Me.Width - (FeuillePropriétés.Width + 20)
                FeuillePropriétés.Top = (Me.Height - FeuillePropriétés.Height) / 2

                FeuillePropriétés.ShowDialog()
                FeuillePropriétés.Dispose()

                EntitésSélectionnées = New Collection
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens EditeurCouleur modally and disposes it once the user closes it.
    ''' </summary>
    Private Sub MenuTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTest.Click
        Dim EditeurCouleur As New EditeurCouleur
        EditeurCouleur.ShowDialog()
        EditeurCouleur.Dispose()
    End Sub

    ''' <summary>
    ''' Only reinitialises the menus when the Print menu is highlighted. No help keyword or context
    ''' menu is set here.
    ''' </summary>
    Private Sub MnuImprimer_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuImprimer.Select
        MenuInitialise()
    End Sub

    ''' <summary>
    ''' Runs the step-by-step 2D tutorial. Mode is switched to "Didactique" first, because the loop
    ''' below keeps running only while Mode keeps that value.
    ''' </summary>
    Public Sub ProcédureDidactique()
        ' Procédure didactique.
        Mode = "Didactique"
        ' Tutorial screens start at 1. AffichageDidactique receives NroDidact on each pass and
        ' clamps it to the range 1 to 21.
        NroDidact = 1

        ' Each pass shows one modal screen. The loop exits only when Mode differs from
        ' "Didactique" after a screen closes, which case 21 of AffichageDidactique causes by
        ' setting Mode to "STOP".
        Do 'Toujours vrai !!

            AffichageDidactique(NroDidact)
            If Mode <> "Didactique" Then
                Exit Do
            End If

        Loop
    End Sub

    ''' <summary>
    ''' Builds one FeuilleDidactique for the given step number and shows it modally at Top 120, 100
    ''' pixels in from the form's right edge. Example: form width 1200 and dialog width 300 give
    ''' Left = 800. Most steps first call Géochronologique with a step-specific number and refresh
    ''' the form. Many also open a non-modal editor pre-filled with the value the user is told to
    ''' type, and dispose it after the tutorial dialog closes.
    ''' </summary>
    Private Sub AffichageDidactique(ByVal Numéro As Integer)
        Dim FeuilleDidactique As New FeuilleDidactique
        FeuilleDidactique.Top = 120
        FeuilleDidactique.Left = Me.Width - FeuilleDidactique.Width - 100
        ' Out-of-range numbers are clamped, not rejected. For example, 0 shows step 1 and 25 shows
        ' step 21, which ends the tutorial.
        If Numéro < 1 Then Numéro = 1
        If Numéro > 21 Then Numéro = 21

        Select Case Numéro
            Case 1
                FeuilleDidactique.Aide = "Didactique"
                FeuilleDidactique.Explication.Lines = {"DIDACTIQUE", "", "Exemple 2D Pas à pas",
                                                       "Lire attentivement", "et cliquer sur Suivant"}
                FeuilleDidactique.Explication.TextAlign = HorizontalAlignment.Center
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 2
                ' Each step refreshes right after this call, so the form is repainted before the
                ' instructions appear.
                Géochronologique(3)
                Me.Refresh()
                Dim EditeurHV As New EditeurHV
                EditeurHV.Aide("Point coordonnées numériques (2D)")
                EditeurHV.Text = "Position du point"
                ' Integer values go into Text properties here through the implicit conversions
                ' that Option Strict Off allows.
                EditeurHV.Horizontale.Text = 200
                EditeurHV.Verticale.Text = 0
                ' Show, not ShowDialog, keeps the editor open beside the modal tutorial dialog
                ' that follows. The editor is disposed only after that dialog returns.
                EditeurHV.Show()

                FeuilleDidactique.Aide = "Point coordonnées numériques (2D)"
                FeuilleDidactique.Explication.Lines = _
                {"Etape 1 : Créer un point H=200 V=0", " ", " - Bouton Point",
                 " - Click droit -Menu contextuel : Coordonnées",
                 " - Aquisition numérique : Valider"}
                FeuilleDidactique.ShowDialog()
                EditeurHV.Dispose()
                Me.Refresh()
            Case 3
                Géochronologique(4)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Droite verticale")
                EditeurLongueur.Text = "Position droite verticale"
                EditeurLongueur.Nombre = 100
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Droite verticale"
                FeuilleDidactique.Explication.Lines = {"Etape 2 : Créer une droite verticale à H=100", " ",
                                                       " - Bouton DROITE", " - Click droit -Menu contextuel : Verticale",
                                                       " - Shift/Click (aquisition numérique)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 4
                Géochronologique(5)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Droite horizontale")
                EditeurLongueur.Text = "Position droite horizontale"
                EditeurLongueur.Nombre = 0
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Droite horizontale"
                FeuilleDidactique.Explication.Lines = {"Etape 3 : Créer une droite horizontale passant par l'origine",
                                                       " ", " - Click droit -Menu contextuel : Horizontale",
                                                       " - Shift/Click (aquisition numérique)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 5
                Géochronologique(6)
                Me.Refresh()
                Dim EditeurAngle As New EditeurAngle
                EditeurAngle.Aide("Droite oblique")
                EditeurAngle.Text = "ANGLE"
                ' The angle is given in radians: -π/3 equals the -60° stated in the instruction
                ' text.
                EditeurAngle.Nombre = -Math.PI / 3
                EditeurAngle.Show()

                FeuilleDidactique.Aide = "Droite oblique"
                FeuilleDidactique.Explication.Lines = {"Etape 4 : Créer une droite oblique à -60°", " ",
                                                       " - Click droit -Menu contextuel : Oblique",
                                                       " - Sélectionner le point", " - Donner la valeur de l'angle"}
                FeuilleDidactique.ShowDialog()
                EditeurAngle.Dispose()
                Me.Refresh()
            Case 6
                Géochronologique(7)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Droite parallèle (2D)")
                EditeurLongueur.Text = "DISTANCE"
                EditeurLongueur.Nombre = 10
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Droite parallèle (2D)"
                FeuilleDidactique.Explication.Lines = _
                {"Etape 5 : Droite parallèle", " - Click droit -Menu contextuel : Parallèle",
                 " - Sélectionnez la droite verticale ", " - Cliquer à coté (du coté droit) ",
                 " - Aquisition numérique (DISTANCE = 10)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 7
                Géochronologique(8)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Droite parallèle (2D)")
                EditeurLongueur.Text = "DISTANCE"
                EditeurLongueur.Nombre = 10
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Droite parallèle (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 6 : Droite parallèle", " ",
                                                       " - Sélectionner la droite horizontale", " - Cliquer au dessus ",
                                                       " - Aquisition numérique (DISTANCE = 10)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 8
                Géochronologique(9)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Droite parallèle (2D)")
                EditeurLongueur.Text = "DISTANCE"
                EditeurLongueur.Nombre = 10
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Droite parallèle (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 7 : Droite parallèle", " ",
                                                       " - Sélectionner la droite oblique", " - Cliquer à coté ",
                                                       " - Aquisition numérique (DISTANCE = 10)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 9
                Géochronologique(10)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Raccorder")
                EditeurLongueur.Text = "RAYON"
                EditeurLongueur.Nombre = 5
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Raccorder"
                FeuilleDidactique.Explication.Lines = {"Etape 8 : Raccorder par un rayon", " ",
                                                       " - Menu Modifier/Raccorder", " - Sélectionner les droites",
                                                       " - Aquisition numérique (RAYON = 5)"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 10
                ' The argument skips 11 because this screen covers steps 9 and 10, after case 9
                ' passed 10. Cases 12 and 14, which also cover several steps, jump the same way.
                Géochronologique(12)
                Me.Refresh()
                Dim EditeurLongueur As New EditeurLongueur
                EditeurLongueur.Aide("Raccorder")
                EditeurLongueur.Text = "RAYON"
                EditeurLongueur.Nombre = 5
                EditeurLongueur.Show()

                FeuilleDidactique.Aide = "Raccorder"
                FeuilleDidactique.Explication.Lines = {"Etapes 9 & 10 : Raccorder", " ",
                                                       " - Sélectionner les droites", " - Valider le rayon"}
                FeuilleDidactique.ShowDialog()
                EditeurLongueur.Dispose()
                Me.Refresh()
            Case 11
                ' From this case through case 18, no helper editor is opened, so only the tutorial
                ' dialog is shown and disposed.
                Géochronologique(13)
                Me.Refresh()
                FeuilleDidactique.Aide = "Limiter"
                FeuilleDidactique.Explication.Lines = {"Etape 11 : Limiter la droite horizontale", " ",
                                                       " - Menu Modifier/Limiter", " - Sélectionner la droite",
                                                       " - Indiquer la limite gauche"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 12
                Géochronologique(16)
                Me.Refresh()
                FeuilleDidactique.Aide = "Limiter"
                FeuilleDidactique.Explication.Lines = {"Etapes 12 13 & 14 : Limiter", " ",
                                                       " - Sélectionner la droite", " - Indiquer la limite"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 13
                Géochronologique(17)
                Me.Refresh()
                FeuilleDidactique.Aide = "Trait"
                FeuilleDidactique.Explication.Lines = {"Etape 15 : Définir la nature de trait", " ", " - Menu Trait/Fort",
                                                       " - Sélectionner un élément"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 14
                Géochronologique(25)
                Me.Refresh()
                FeuilleDidactique.Aide = "Trait"
                FeuilleDidactique.Explication.Lines = {"Etapes 16 à 23 : Trait fort", " ",
                                                       " - Sélectionner les éléments"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 15
                Géochronologique(26)
                Me.Refresh()
                FeuilleDidactique.Aide = "Bouton COTE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 24 : Cotation", " - Bouton COTE",
                                                       " - Sélectionner Les éléments à coter",
                                                       " - Indiquer la position d'affichage", " - Valider : RETURN"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 16
                Géochronologique(27)
                Me.Refresh()
                FeuilleDidactique.Aide = "Bouton COTE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 25 : Coter l'angle", " ", " - Sélectionner Les droites",
                                                       " - Indiquer la position d'affichage", " - Valider : RETURN"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 17
                Géochronologique(28)
                Me.Refresh()
                FeuilleDidactique.Aide = "Bouton COTE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 26 : Distance droites //", " ",
                                                       " - Sélectionner Les droites",
                                                       " - Indiquer la position d'affichage", " - Valider : RETURN"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 18
                Géochronologique(29)
                Me.Refresh()
                FeuilleDidactique.Aide = "Bouton COTE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 27 : Coter le rayon", " ", " - Sélectionner Le congé",
                                                       " - Indiquer la position d'affichage", " - Valider : RETURN"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 19
                Géochronologique(30)
                Me.Refresh()
                ' The symbol catalogue stays open beside the tutorial dialog and is disposed after
                ' the form's refresh that follows that dialog.
                Dim CatalogueSymbole As New CatalogueSymbole
                CatalogueSymbole.Show()
                FeuilleDidactique.Aide = "Bouton SYMBOLE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 28 : Symbole", " - Bouton SYMBOLES",
                                                       " - Sélectionner le symbole", " - Positionner le symbole",
                                                       " - Sélectionner l'élément à lier/Valider"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
                CatalogueSymbole.Dispose()
            Case 20
                Géochronologique(31)
                Me.Refresh()
                FeuilleDidactique.Aide = "Bouton SYMBOLE (2D)"
                FeuilleDidactique.Explication.Lines = {"Etape 28 : Symbole", "", " - Sélectionner le symbole",
                                                       " - Positionner le symbole",
                                                       " - Sélectionner l'élément à lier/Valider"}
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
            Case 21
                FeuilleDidactique.Aide = "Didactique"
                ' Dim Ligne(2) declares three elements, indexes 0 to 2, so the two empty lines
                ' push " FIN " to the third row.
                Dim Ligne(2) As String
                FeuilleDidactique.Explication.TextAlign = HorizontalAlignment.Center
                Ligne(0) = ""
                Ligne(1) = ""
                Ligne(2) = " FIN "
                FeuilleDidactique.Explication.Lines = Ligne
                FeuilleDidactique.ShowDialog()
                Me.Refresh()
                ' Setting "STOP" is the exit signal ProcédureDidactique waits for. Any later call
                ' with Numéro 21 or higher repeats this end screen.
                Mode = "STOP"
        End Select
        ' Every case falls through to here, so the tutorial form is disposed on each step,
        ' including the end screen.
        FeuilleDidactique.Dispose()

    End Sub

    ''' <summary>
    ''' Prepares the SVG export selection rather than writing output directly. It sets Mode, a
    ''' tooltip and a help topic, and attaches the selection context menu.
    ''' </summary>
    Private Sub MnuSortieSVG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSortieSVG.Click

        ' Définition de la sortie vesr l'interface SVG 

        Mode = "Interface SVG"
        AfficheInfoBulle("Interface graphique vectoriel")
        HelpProvider1.SetHelpKeyword(Me, "Sortie interface SVG")
        ' The list of pickable kinds leaves out points, dimensions, texts, zones and symbols, so
        ' only lines, circles and curves can be chosen for this mode.
        Entités = "Droite Cercle Courbe de Bézier Courbe MiCô "
        Me.ContextMenu = MenuSélectionner
    End Sub

End Class
