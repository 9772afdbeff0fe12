' Menu handlers and line builders for the drawing board form: mirroring the view, showing the
' frame, entering the 3D import, move and edit modes, and building straight lines. Each menu click
' sets the shared Mode string, a help keyword and a tooltip. The builders take one click point,
' given as model coordinates X, Y, Z plus plane coordinates H, V. Each builder that completes a
' line adds it to Géométrie, then calls PetitPoucet and Refresh. Constructions needing several
' clicks keep their progress between calls in Droite1, Point1, Sauf and the P0/P1 fields, and
' reset them once the line is added.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    'Variables locales
    ''' <summary>
    ''' P0 and P1 hold the click points on the bisector's first and second line.
    ''' </summary>
    Dim P0 As Coordonnées
    Dim P1 As Coordonnées
    Dim P2 As Coordonnées
    Dim P3 As Coordonnées
    Dim Compteur As Integer

#Region "Designer"
#End Region

#Region "Pull down Affichage"
    ''' <summary>
    ''' The drawing is turned over only when none of its dimensions, texts, zones or symbols belong
    ''' to this board. The view matrix, the depth and the horizontal centring are then all negated
    ''' or mirrored together, so the drawing flips as one.
    ''' </summary>
    Private Sub MnuPlancheMiroir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlancheMiroir.Click
        Dim g As Object
        Me.HelpProvider1.SetHelpKeyword(Me, "Miroir")

        'Vérification : pas d'élément cote-texte-zone-symbole
        Dim AvecAnnotations As Boolean = False
        Me.ContextMenu = Nothing

        ' Element kinds are matched by their full type name string. An element blocks the flip
        ' only if its Tag equals this form's Tag, so annotations on other boards are ignored.
        For Each g In Géométrie
            Select Case g.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Cote"
                    Dim Elément As Cote = g
                    If Elément.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Texte"
                    Dim Elément As Texte = g
                    If Elément.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Zone"
                    Dim Elément As Zone = g
                    If Elément.Tag = Me.Tag Then AvecAnnotations = True
                Case "Vallevo.ModuleGéométrie+Symbole"
                    Dim Elément As Symbole = g
                    If Elément.Tag = Me.Tag Then AvecAnnotations = True
            End Select
        Next g

        'On ne sélectionne pas d'élement cote-texte-zone-symbole
        If AvecAnnotations Then
            MsgBox("On ne peut pas retourner un dessin s'il contient des cotes, textes, symboles ou zones", MsgBoxStyle.Information, "ATTENTION")

        Else
            'Changement de signe de la matrice de transformation perspective
            Dim MatriceProduit(2, 2) As Double
            Dim MatriceMiroir(2, 2) As Double

            ' diag(-1, +1, -1) negates the first and third axes and keeps the second. Its
            ' determinant is +1, so it acts as a half turn about the second axis rather than a
            ' true reflection. Entries not set stay at zero.
            MatriceMiroir(0, 0) = -1
            MatriceMiroir(1, 1) = +1
            MatriceMiroir(2, 2) = -1

            ' MatriceProduit receives the combination of the current view matrix with the mirror
            ' matrix and then replaces the view matrix.
            ProdMat(MatriceProduit, Me.Dessin1.Matrice, MatriceMiroir)
            Me.Dessin1.Matrice = MatriceProduit

            'Retournement de la planche / 3e coordonnée
            Me.Dessin1.Profondeur = -Me.Dessin1.Profondeur

            'Retournement de la planche / 1re coordonnée
            Me.Dessin1.CentrageH = Dessin1.LargeurPapier - Dessin1.CentrageH
            Me.Dessin1.H0 = Me.Dessin1.CentrageH * Me.Dessin1.EchEcran * Me.Dessin1.Zoom
            Me.Dessin1.Encadrement()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each click flips border visibility and repaints, so two clicks restore the original state.
    ''' </summary>
    Private Sub MnuAffichageCartouche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAffichageCartouche.Click
        Me.Dessin1.VoirBordure = Not (Me.Dessin1.VoirBordure)
        Me.Refresh()
        Me.HelpProvider1.SetHelpKeyword(Me, "Cadre et cartouche")
    End Sub

#End Region

#Region "Pull down Dessin 3D"
    ''' <summary>
    ''' Switches to projecting 3D elements, limits selection to the listed kinds and turns the 3D
    ''' view on. The tooltip reports when Hors is empty, meaning there is nothing to project.
    ''' </summary>
    Private Sub MnuPlanche3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPlanche3D.Click
        'Activation MODE
        Mode = "Importer: Projection 3D > 2D"
        Entités = "Point Droite Courbe de Bézier Courbe MiCô  Cercle"
        Me.ContextMenu = Me.MenuSélectionner
        'Changement du point de vue : restitution du dessin 3D
        Voir3D = True
        Me.Refresh()
        Me.HelpProvider1.SetHelpKeyword(Me, "Importer 3D")

        If Hors.Count = 0 Then
            AfficheInfoBulle("IMPORTER : Projection" & Chr(13) & _
                    "Il n'y a pas d'élément 3D" & Chr(13) & _
                    "à projeter dans le plan du dessin")
        Else
            AfficheInfoBulle("IMPORTER : Projection" & Chr(13) & _
                    "Sélectionner un élément 3D")
        End If
    End Sub
#End Region

#Region "Pull down Mode"
    ''' <summary>
    ''' Move mode is enabled only when at least one displacement exists; otherwise Mode is cleared
    ''' and the inverse command is greyed out. The copy item's caption names the opposite of the
    ''' current Copie state, because the menu item switches to that state.
    ''' </summary>
    Private Sub MnuDéplacement_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDéplacement.Select
        MenuInitialise()

        'Action déplacement: sélection des entités 2D (le déplacement 3D est interdit)
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Cercle Zone Symbole"

        If Déplacements.Count > 0 Then
            Mode = "Déplacer"
            Me.MnuDéplacementInverse.Enabled = True
        Else
            Mode = ""
            Me.MnuDéplacementInverse.Enabled = False
        End If

        If Copie Then
            Me.MnuDéplacementCopie.Text = "Sans copie"
        Else
            Me.MnuDéplacementCopie.Text = "Avec copie"
        End If

        Me.HelpProvider1.SetHelpKeyword(Me, "Déplacement / Transformation 2D")
        Me.ContextMenu = Me.MenuSélectionner

        'Affichage
        If Déplacements.Count = 0 Then
            AfficheInfoBulle("Pas de déplacement défini" & Chr(13) & _
                    "Définir un déplacement")
        Else
            If Copie Then
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & Chr(13) & _
                    Déplacement1.Nom & Chr(13) & _
                    "Avec copie")
            Else
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & Chr(13) & _
                        Déplacement1.Nom & Chr(13) & _
                        "Sans copie")
            End If
        End If

        ' This test runs after the count check, so a symmetry always disables the inverse command,
        ' even when displacements exist.
        If Déplacement1.Typ = "Symétrie" Then Me.MnuDéplacementInverse.Enabled = False
        CopieMenu(MnuDéplacement, sender)
    End Sub
#End Region

#Region "Pull down Modifier"
    ''' <summary>
    ''' Clears the context menu so no selection menu is offered while editing.
    ''' </summary>
    Private Sub MnuModifier_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuModifier.Select
        MenuInitialise()
        Me.ContextMenu = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me, "Modifier un dessin")
    End Sub
#End Region

#Region "Pull down Droite"
    Private Sub MnuDroite2Points_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroite2Points.Click
        Mode = "Droite: 2 points"
        AfficheInfoBulle("Droite: 2 Points")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite 2 points (2D)")
    End Sub

    ''' <summary>
    ''' Two-click line. Droite1.Visible marks that the first point is already placed, so each call
    ''' handles either the first or the second click. When Defpoint returns False, nothing changes.
    ''' </summary>
    Private Sub Droite2Points(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        'Définition 1er ou 2e point
        If Not Defpoint(X, Y, Z, H, V) Then Exit Sub

        'Saisie d'un 2e point
        If Droite1.Visible Then
            Droite1.Pt1 = New Coordonnées(X, Y, Z)

            'Création d'une droite
            'Droites non nulles
            If Droite1.Longueur < 1 / 1000 Then Exit Sub

            Point1 = New Point3D
            Droite1.Couleur = CouleurParDéfaut
            Géométrie.Add(Droite1)
            PetitPoucet()

            'Nouvelle Droite
            Droite1 = New Droite(0, 1)
            Me.Refresh()

            Exit Sub
        End If

        'Définition 1er point
        Voir(New Point3D(X, Y, Z))
        Droite1.Pt0 = New Coordonnées(X, Y, Z)
        Droite1.Visible = True

    End Sub

    Private Sub MnuDroiteVerticale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteVerticale.Click
        Mode = "Droite verticale"
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite verticale")
        AfficheInfoBulle("Création de droite verticale:" & Chr(13) & _
                    "définir un point de passage" & Chr(13) & _
                    "SHIFT = valeur numérique")
    End Sub

    ''' <summary>
    ''' Builds a line at abscissa H that spans the sheet vertically. It runs from the lower limit
    ''' (10 + CentrageV + Marge - HauteurPapier) / EchDessin to the upper limit (CentrageV - Marge)
    ''' / EchDessin. For example, CentrageV 200, Marge 10, HauteurPapier 210 and EchDessin 1 give a
    ''' span from 10 to 190.
    ''' </summary>
    Private Sub DroiteVerticale(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        If Defpoint(X, Y, Z, H, V) Then
            Dim Droite2 As New Droite(0, 1)

            Droite2.Pt0.X = H
            Droite2.Pt0.Y = (10 + Dessin1.CentrageV + Marge - Dessin1.HauteurPapier) / Dessin1.EchDessin
            Droite2.Pt0.Z = Dessin1.Profondeur
            Droite2.Pt1.X = H
            Droite2.Pt1.Y = (Dessin1.CentrageV - Marge) / Dessin1.EchDessin
            Droite2.Pt1.Z = Dessin1.Profondeur

            ' The endpoints are computed in the flat sheet plane at depth Profondeur. Démonter
            ' maps them through the view matrix before the line is stored.
            Droite2 = Démonter(Droite2, Dessin1.Matrice)
            Droite2.Couleur = CouleurParDéfaut
            Droite2.Largeur = 1
            Droite2.Visible = True
            Géométrie.Add(Droite2)
            PetitPoucet()
            Me.Refresh()

        End If
    End Sub

    Private Sub MnuDroiteHorizontale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteHorizontale.Click
        Mode = "Droite horizontale"
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite horizontale")
        AfficheInfoBulle("Création de droite horizontale:" & Chr(13) & _
                    "définir un point de passage" & Chr(13) & _
                    "SHIFT = valeur numérique")
    End Sub

    ''' <summary>
    ''' Horizontal counterpart: a line at ordinate V from the right limit (LargeurPapier -
    ''' (CentrageH + Marge)) / EchDessin to the left limit (Marge - CentrageH) / EchDessin. For
    ''' example, width 297, CentrageH 100, Marge 10 and EchDessin 1 give a span from 187 to -90.
    ''' </summary>
    Private Sub DroiteHorizontale(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        If Defpoint(X, Y, Z, H, V) Then
            Dim Droite2 As New Droite(0, 1)

            Droite2.Pt0.X = (Dessin1.LargeurPapier - (Dessin1.CentrageH + Marge)) / Dessin1.EchDessin
            Droite2.Pt0.Y = V
            Droite2.Pt0.Z = Dessin1.Profondeur
            Droite2.Pt1.X = (Marge - Dessin1.CentrageH) / Dessin1.EchDessin
            Droite2.Pt1.Y = V
            Droite2.Pt1.Z = Dessin1.Profondeur
            Droite2 = Démonter(Droite2, Dessin1.Matrice)
            Droite2.Couleur = CouleurParDéfaut
            Droite2.Largeur = 1
            Droite2.Visible = True
            Géométrie.Add(Droite2)
            PetitPoucet()
            Me.Refresh()
        End If
    End Sub

    Private Sub MnuDroiteOblique_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteOblique.Click
        Mode = "Droite oblique"
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite oblique")
        AfficheInfoBulle("Création de droite oblique:" & Chr(13) & _
            "définir un point de passage et" & Chr(13) & _
            "un angle avec l'horizontale")
    End Sub

    ''' <summary>
    ''' Line through the clicked point at angle Angle1 from the horizontal. Angle1 goes straight
    ''' into Cos and Sin, so it is in radians here. The dialog starts from the previous angle, and
    ''' cancelling clears the selection and creates nothing.
    ''' </summary>
    Private Sub DroiteOblique(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        If Defpoint(X, Y, Z, H, V) Then
            Voir(New Point3D(X, Y, Z))

            Dim Fenêtre As New EditeurAngle

            'Définition d'une droite oblique: point de passage et angle
            Fenêtre.Aide("Droite oblique")
            Fenêtre.Text = "ANGLE"

            'Ancienne angulation
            Fenêtre.Nombre = Angle1

            'Dialogue pour modifier la mesure de l'angle
            If Fenêtre.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Angle1 = Fenêtre.Nombre
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Fenêtre.Dispose()
                Exit Sub
            End If
            Fenêtre.Dispose()

            'Dessin d'une droite oblique > 1 droite
            Dim Droite2 As New Droite(0, 1)

            ' The ends are pushed a million units either side of (H, V) so that the frame clipping
            ' below always decides where the drawn segment starts and ends.
            Droite2.Pt0.X = H - 1000000 * Cos(Angle1)
            Droite2.Pt0.Y = V - 1000000 * Sin(Angle1)
            Droite2.Pt0.Z = Dessin1.Profondeur
            Droite2.Pt1.X = H + 1000000 * Cos(Angle1)
            Droite2.Pt1.Y = V + 1000000 * Sin(Angle1)
            Droite2.Pt1.Z = Dessin1.Profondeur

            'Intersection avec le cadre
            If Cos(Angle1) <> 0 Then
                If Droite2.Pt0.X < (Marge - Dessin1.CentrageH) / Dessin1.EchDessin Then
                    Droite2.Pt0.X = (Marge - Dessin1.CentrageH) / Dessin1.EchDessin
                    Droite2.Pt0.Y = V - (H - Droite2.Pt0.X) / Cos(Angle1) * Sin(Angle1)
                End If
                If Droite2.Pt1.X < (Marge - Dessin1.CentrageH) / Dessin1.EchDessin Then
                    Droite2.Pt1.X = (Marge - Dessin1.CentrageH) / Dessin1.EchDessin
                    Droite2.Pt1.Y = V + (Droite2.Pt1.X - H) / Cos(Angle1) * Sin(Angle1)
                End If

                If Droite2.Pt0.X > (Dessin1.LargeurPapier - (Dessin1.CentrageH + Marge)) / Dessin1.EchDessin Then
                    Droite2.Pt0.X = (Dessin1.LargeurPapier - (Dessin1.CentrageH + Marge)) / Dessin1.EchDessin
                    Droite2.Pt0.Y = V - (H - Droite2.Pt0.X) / Cos(Angle1) * Sin(Angle1)
                End If
                If Droite2.Pt1.X > (Dessin1.LargeurPapier - (Dessin1.CentrageH + Marge)) / Dessin1.EchDessin Then
                    Droite2.Pt1.X = (Dessin1.LargeurPapier - (Dessin1.CentrageH + Marge)) / Dessin1.EchDessin
                    Droite2.Pt1.Y = V + (Droite2.Pt1.X - H) / Cos(Angle1) * Sin(Angle1)
                End If

            End If
            ' Then clips in Y, with X recomputed through Cos/Sin. Example with X limits -90..187,
            ' Y limits -100..100, (H, V) = (0, 0) and 45°: Pt0 becomes (-90, -90) in the X step.
            ' Pt1 becomes (187, 187) in the X step and then (100, 100) in the Y step.
            If Sin(Angle1) <> 0 Then
                'Intersection avec le cadre
                If Droite2.Pt0.Y < (10 + Dessin1.CentrageV + Marge - Dessin1.HauteurPapier) / Dessin1.EchDessin Then
                    Droite2.Pt0.Y = (10 + Dessin1.CentrageV + Marge - Dessin1.HauteurPapier) / Dessin1.EchDessin
                    Droite2.Pt0.X = H - (V - Droite2.Pt0.Y) / Sin(Angle1) * Cos(Angle1)
                End If
                If Droite2.Pt1.Y < (10 + Dessin1.CentrageV + Marge - Dessin1.HauteurPapier) / Dessin1.EchDessin Then
                    Droite2.Pt1.Y = (10 + Dessin1.CentrageV + Marge - Dessin1.HauteurPapier) / Dessin1.EchDessin
                    Droite2.Pt1.X = H + (Droite2.Pt1.Y - V) / Sin(Angle1) * Cos(Angle1)
                End If

                If Droite2.Pt0.Y > (Dessin1.CentrageV - Marge) / Dessin1.EchDessin Then
                    Droite2.Pt0.Y = (Dessin1.CentrageV - Marge) / Dessin1.EchDessin
                    Droite2.Pt0.X = H - (V - Droite2.Pt0.Y) / Sin(Angle1) * Cos(Angle1)
                End If
                If Droite2.Pt1.Y > (Dessin1.CentrageV - Marge) / Dessin1.EchDessin Then
                    Droite2.Pt1.Y = (Dessin1.CentrageV - Marge) / Dessin1.EchDessin
                    Droite2.Pt1.X = H + (Droite2.Pt1.Y - V) / Sin(Angle1) * Cos(Angle1)
                End If

            End If

            ' As with the other builders, the clipped plane segment is mapped through the view
            ' matrix before it is stored.
            Droite2 = Démonter(Droite2, Dessin1.Matrice)
            Droite2.Couleur = CouleurParDéfaut
            Droite2.Largeur = 1
            Droite2.Visible = True

            Géométrie.Add(Droite2)
            PetitPoucet()

            Me.Refresh()
        End If
    End Sub

    Private Sub MnuDroiteParallèle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteParallèle.Click
        Mode = "Droite parallèle"
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite parallèle (2D)")
        AfficheInfoBulle("Création de droite parallèle:" & Chr(13) & _
            "Sélectionner une droite et" & Chr(13) & _
            "un point de passage" & Chr(13) & _
            "SHIFT = numérique")
    End Sub

    ''' <summary>
    ''' Parallel line, built over several calls. While no line is chosen, MD asks Repère for a line;
    ''' the chosen index is added to Sauf and the line is kept in Droite1. Next, a clicked point
    ''' becomes Point1. When both are set, the distance dialog runs and the parallel is added.
    ''' </summary>
    Private Sub DroiteParallèle(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim D As Double

        Dim MD As String
        MD = ""
        If Droite1.Visible = False Then MD = "Droite"

        'Changement / désignation droite
        Rep = Repère(MD, Où, Près, Sauf, Dans)
        If MD = "Droite" Then
            Sauf.Add(Rep)
            Droite1 = Géométrie(Rep)
            Voir(Droite1)

            'Changement / désignation point
        ElseIf Not Point1.Visible Then
            'Définition : 1er point
            If Not Defpoint(X, Y, Z, H, V) Then Exit Sub
            Point1 = New Point3D(X, Y, Z)
            Point1.Visible = True
            Voir(Point1)
        End If

        'Création : droite à une distance de la droite désignée
        If Point1.Visible And Droite1.Visible Then
            'Fenêtre de dialogue : distance
            D = DistPD(Point1.Coor, Droite1)

            Dim Fenêtre As New EditeurLongueur

            Fenêtre.Aide("Droite parallèle (2D)")

            Fenêtre.Text = "DISTANCE"

            Fenêtre.Nombre = D

            If Fenêtre.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                D = Fenêtre.Nombre
            Else
                D = 0
            End If
            Fenêtre.Dispose()

            ' Both outcomes clear Point1, Droite1 and Sauf, so the next call starts a new
            ' construction.
            If D <> 0 Then
                Géométrie.Add(Droite1.Parallèle(D, Point1.Coor, Dessin1))
                PetitPoucet()
                Point1 = New Point3D
                Droite1 = New Droite(0, 1)
                Me.Refresh()
            Else
                EntitésSélectionnées = New Collection
                Point1 = New Point3D
                Droite1 = New Droite(0, 1)
                Me.Refresh()
            End If
            Sauf = New Collection
        End If
    End Sub

    Private Sub MnuDroitePerpendiculaire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroitePerpendiculaire.Click
        Mode = "Droite perpendiculaire"
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite perpendiculaire (2D)")
        AfficheInfoBulle("Création de droite perpendiculaire:" & Chr(13) & _
            "Sélectionner une droite et" & Chr(13) & _
            "un point de passage")
    End Sub

    ''' <summary>
    ''' Perpendicular line, picked in the same line-then-point order as the parallel, but without an
    ''' exclusion collection. Both line and point are flattened through Monter so that the vectors
    ''' are worked out in the sheet plane.
    ''' </summary>
    Private Sub DroitePerpendiculaire(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim MD As String
        MD = ""
        If Droite1.Visible = False Then MD = "Droite"

        'Changement / désignation droite
        Rep = Repère(MD, Où, Près, Nothing, Dans)
        If MD = "Droite" Then
            Droite1 = Géométrie(Rep)
            Voir(Droite1)

            'Changement / désignation point
        ElseIf Not Point1.Visible Then
            'Définition : 1er point
            If Defpoint(X, Y, Z, H, V) Then
                Point1 = New Point3D(X, Y, Z)
                Point1.Visible = True
                Voir(Point1)
            End If
        End If

        'Création : droite perpendiculaire à la droite désignée
        If Point1.Visible And Droite1.Visible Then
            'Mise à plat
            Droite1 = Monter(Droite1, Dessin1.Matrice)
            Point1 = Monter(Point1, Dessin1.Matrice)

            Dim Vecteur1 As New Vecteur(Droite1.Pt0, Droite1.Pt1)
            Dim Vecteur2 As New Vecteur(Droite1.Pt0, Point1.Coor)
            Dim Vecteur3 As Vecteur

            ' (V1 × V2) × V1 is the part of V2 square to the line, pointing from the line toward
            ' the point. For the line (0,0)-(10,0) and the point (3,4), it gives (0,400,0). Scaled
            ' to the distance 4, it becomes (0,4,0), so Pt1 = Point1 - Vecteur2 = (3,0), the foot
            ' of the perpendicular.
            Vecteur3 = ProdVect(Vecteur1, Vecteur2)
            Vecteur2 = ProdVect(Vecteur3, Vecteur1)

            ' When the point lies on the line, the cross products vanish. The in-plane normal (dy,
            ' -dx, 0) is used instead: for the point (3,0) on that line, it is (0,-10,0), and Pt1
            ' becomes (3,10).
            If Vecteur2.Longueur < 0.000001 Then
                Vecteur2 = New Vecteur(Droite1.Pt1.Y - Droite1.Pt0.Y, Droite1.Pt0.X - Droite1.Pt1.X, 0)
            Else
                Vecteur2.Longueur = DistPD(Point1.Coor, Droite1)
            End If

            Droite1.Pt0 = Point1.Coor
            Droite1.Pt1.X = Point1.X - Vecteur2.X
            Droite1.Pt1.Y = Point1.Y - Vecteur2.Y
            ' Only Pt1's depth is forced to Profondeur; Pt0 takes the flattened point as it is.
            ' The line is then mapped back through Démonter.
            Droite1.Pt1.Z = Dessin1.Profondeur

            'Mise en perspective
            Droite1 = Démonter(Droite1, Dessin1.Matrice)

            Droite1.Visible = True
            Droite1.Couleur = CouleurParDéfaut
            Droite1.Style = StyleContinu
            Droite1.Largeur = EpaisseurTraitFin
            Droite1.Lien = 0
            Géométrie.Add(Droite1)
            PetitPoucet()
            Point1 = New Point3D
            Droite1 = New Droite(0, 1)
            Me.Refresh()
        End If

    End Sub

    Private Sub MnuDroiteBissectrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteBissectrice.Click
        Mode = "Droite bissectrice"
        Me.HelpProvider1.SetHelpKeyword(Me, "Bissectrice (2D)")
        AfficheInfoBulle("Création de droite bissectrice:" & Chr(13) & _
            "Sélectionner deux droites")
    End Sub

    ''' <summary>
    ''' Bisector from two line picks. The first pick stores the line in Droite1, adds it to Sauf so
    ''' it cannot be picked twice, and saves the click position in P0. The second pick saves its
    ''' click in P1 and builds the bisector of the angle that holds both clicks.
    ''' </summary>
    Private Sub DroiteBissectrice()
        Dim Droite2 As Droite
        Dim Nouvelle As Droite
        Dim V1 As Vecteur
        Dim V2 As Vecteur
        Dim D As Double

        Dim MD As String
        MD = "Droite"

        'Changement / désignation droites
        Rep = Repère(MD, Où, Près, Sauf, Dans)
        If MD = "Droite" Then
            If Droite1.Visible Then
                Droite2 = Géométrie(Rep)
                Voir(Droite2)

                P1 = New Coordonnées(Où.X, Où.Y, Où.Z)

                Nouvelle = New Droite(0, 1)
                ' Pt0 is where the two lines cross, as found from the second click position.
                Nouvelle.Pt0 = Intersection(Droite2, Droite1, Dessin1, Où)

                V1 = New Vecteur(Nouvelle.Pt0, P0)
                V2 = New Vecteur(Nouvelle.Pt0, P1)

                ' Both vectors are set to the same length, their summed lengths, so their half-sum
                ' points along the bisector. Example: axes crossing at the origin with clicks
                ' (4,0) and (0,2) give D 6, V1 (6,0), V2 (0,6) and Pt1 (3,3).
                D = V1.Longueur + V2.Longueur
                V1.Longueur = D
                V2.Longueur = D

                Nouvelle.Pt1.X = Nouvelle.Pt0.X + (V1.X + V2.X) / 2
                Nouvelle.Pt1.Y = Nouvelle.Pt0.Y + (V1.Y + V2.Y) / 2
                Nouvelle.Pt1.Z = Nouvelle.Pt0.Z + (V1.Z + V2.Z) / 2
                Nouvelle.Visible = True
                Nouvelle.Couleur = CouleurParDéfaut
                Nouvelle.Style = StyleContinu
                Nouvelle.Largeur = EpaisseurTraitFin
                ' This line is stored as computed from the click positions, without the Démonter
                ' step used by the other builders.
                Géométrie.Add(Nouvelle)

                PetitPoucet()

                Point1 = New Point3D
                Droite1 = New Droite(0, 1)
                Sauf = New Collection
                Me.Refresh()

            Else
                Droite1 = Géométrie(Rep)
                Sauf.Add(Rep)
                Voir(Droite1)

                P0 = New Coordonnées(Où.X, Où.Y, Où.Z)

                ' Marks that the first line is chosen, so the next call takes the second-line
                ' branch.
                Droite1.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only sets the mode, help keyword and tooltip for building a perpendicular bisector.
    ''' </summary>
    Private Sub MnuDroiteMédiatrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDroiteMédiatrice.Click
        Mode = "Droite médiatrice"
        Me.HelpProvider1.SetHelpKeyword(Me, "Médiatrice (2D)")
        AfficheInfoBulle("Création de droite médiatrice:" & Chr(13) & _
            "Sélectionner une droite")
    End Sub

#End Region

End Class
