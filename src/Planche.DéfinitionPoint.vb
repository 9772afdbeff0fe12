' Turns a mouse pick on the sheet into a 3D point and feeds it to curve construction. It also
' sizes and lays out the sheet. Defpoint snaps the pick to existing geometry, or to the
' intersection of two picked entities, through Repère and the shared Où, Près and Sauf values.
' When Shift is set it lets the user type the position in a dialog. It returns both absolute X, Y,
' Z and local H, V coordinates. CourbeMiCôLieu and CourbeBézierRéseau append each accepted point
' to the curve being built and redraw it. Formatage sets paper, layout, sheet number and the snap
' tolerance Près that Defpoint relies on, and AdaptEcran redoes the layout and tolerance.
Partial Public Class Planche
    Inherits Form
#Region "DECLARATION DES VARIABLES PARTAGEES"

    'Propriétés de construction du point 
    Private l As ModuleGéométrie.Coordonnées

#End Region

#Region "LE POINT"
    ''' <summary>
    ''' All five arguments are both input and output. X, Y and Z are kept as the point when nothing
    ''' is picked, and H and V seed the dialogs. Every cancel path exits before any argument is
    ''' written, so the caller's values survive an abandon.
    ''' </summary>
    Public Function Defpoint(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef H As Double, ByRef V As Double) As Boolean
        'Détermine les coordonnées d'un point défini par l'utilisateur sur l'écran, grâce à la souris
        'Le point créé peut être accroché aux géométries existantes, au qualificatif près
        'Defpoint=true si un point est créé, false si l'utilisateur abandonne la création du point

        Dim E As Coordonnées
        Dim Cb As Integer
        Dim Genre As String = "Point Origine Extrémité Centre Droite Courbe de Bézier Courbe MiCô Cercle"
        Dim Genre1 As String = " Origine Extrémité Centre Droite Courbe de Bézier Courbe MiCô Cercle"
        Dim Commande As String = "Position "
        Dim Result As Point3D = New Point3D

        ' Set first so that each Exit Function taken on a dialog cancel reports an abandon.
        Defpoint = False 'fin anormale 

        'Choix du genre: "Point", "Origine", "Extrémité", "Droite", "Courbe de Bézier","Courbe MiCô","Cercle"
        Rep = Repère(Genre, Où, Près, Sauf, Dans)
        ' The first picked entity is excluded so the second Repère call cannot return the same
        ' entity as intersection partner.
        Sauf.Add(Rep)
        ' Genre is tested afterwards as a single kind or "Rien", so the code relies on Repère
        ' narrowing the list to the kind found.
        If Genre = "Point" Then
            ' A picked point entity is reused from Géométrie as the result instead of a copy at
            ' Où.
            Result = Géométrie.Item(Rep)
            Commande = "Position du point"
        ElseIf Genre = "Extrémité" Or Genre = "Origine" Or Genre = "Centre" Then
            ' Origin, endpoint and centre picks take Où, the snapped location Repère reported.
            Result = New Point3D(Où)
            If Genre = "Extrémité" Then Commande = "Position de l' extrémité"
            If Genre = "Origine" Then Commande = "Position de l' origine"
            If Genre = "Centre" Then Commande = "Position du centre"
        ElseIf Genre <> "Rien" Then
            If Genre = "Droite" Then Commande = "Position du point sur la droite"
            If Genre = "Cercle" Then Commande = "Position sur le cercle"
            If Genre = "Courbe de Bézier" Then Commande = "Position du point"
            If Genre = "Courbe MiCô" Then Commande = "Position du point"
            ' On a line, circle or curve the pick location is the default unless a nearby
            ' intersection is found below.
            Result = New Point3D(Où)

            'Choix des entités supports du point
            Cb = Repère(Genre1, E, Près, Sauf, Dans)
            ' Exclusions are cleared once both picks are done so later picks see all entities.
            Sauf = New Collection

            'Calcul de l'intersection entre la première entité support et la deuxième si elle existe
            If Genre1 <> "Rien" Then
                ' Among possible intersections of the two supports, Où is passed so the one near
                ' the click can be chosen.
                Result = New Point3D(Intersection(Géométrie.Item(Rep), Géométrie.Item(Cb), Dessin1, Où))
                ' An intersection farther than Près from the click is discarded, e.g. with Près =
                ' 3 an intersection 5 units away leaves the point at Où.
                If DistPP(Où, Result.Coor) > Près Then
                    Result = New Point3D(Où)
                Else
                    Commande = "Position de l'intersection"
                    ' Clearing Genre keeps a Shift edit from treating the intersection as a free
                    ' position on a line or circle; it goes to the mode or general dialog instead.
                    Genre = ""
                End If
            End If
        Else
            ' Nothing picked: the incoming X, Y, Z are kept as the point.
            Result = New Point3D(X, Y, Z)
        End If

        Sauf = New Collection
        'modification possible des coordonnées du point
        If Me.Shift Then
            ' Shift is consumed so only this one point is edited numerically.
            Me.Shift = False

            'choix de la position sur une droite préexistante
            If Genre = "Droite" Then
                ' The dialog moves Result.Coor along the picked line; Cancel returns False.
                If EditerPositionNumériqueSurDroite(Géométrie.Item(Rep), Result.Coor, Me) = DialogResult.Cancel Then Exit Function

                'choix de la position sur un cercle préexistant
            ElseIf Genre = "Cercle" Then
                If EditerPositionNumériqueSurCercle(Géométrie.Item(Rep), Result.Coor, Me) = DialogResult.Cancel Then Exit Function

                'choix de la position d'une droite verticale
            ElseIf Mode = "Droite verticale" Then
                Dim E1 As New EditeurLongueur
                ' Only the horizontal position is asked; V keeps its current value.
                E1.Aide("Droite verticale")
                E1.Text = "Position droite verticale"
                E1.Nombre = H
                If E1.ShowDialog() = DialogResult.OK Then
                    H = E1.Nombre
                    ' The local H, V pair at the drawing depth is converted back to absolute
                    ' coordinates through the drawing matrix.
                    E = New Coordonnées(H, V, Dessin1.Profondeur)
                    E = ModuleGéométrie.Replace(E, Dessin1.Matrice, New Vecteur)
                    Result = New Point3D(E)
                    E1.Dispose()
                Else
                    E1.Dispose()
                    Exit Function
                End If

                'choix de la position d'une droite horizontale
            ElseIf Mode = "Droite horizontale" Then
                Dim E1 As New EditeurLongueur
                E1.Aide("Droite horizontale")
                E1.Text = "Position droite horizontale"
                ' Mirror of the vertical case: only V is edited and H is kept.
                E1.Nombre = V
                If E1.ShowDialog() = DialogResult.OK Then
                    V = E1.Nombre
                    E = New Coordonnées(H, V, Dessin1.Profondeur)
                    E = ModuleGéométrie.Replace(E, Dessin1.Matrice, New Vecteur)
                    Result = New Point3D(E)
                    E1.Dispose()
                Else
                    E1.Dispose()
                    Exit Function
                End If

                'choix de la position dans le plan horizontal
            Else
                ' General case: both local coordinates are edited, with the dialog given the
                ' drawing scale, matrix and depth.
                Dim E1 As New EditeurHV
                Dim F1 As Coordonnées
                F1 = New Coordonnées
                E1.Aide("Coordonnées horizontale et verticale")
                E1.Text = Commande
                E1.PositionHorizontale = H
                E1.PositionVerticale = V
                E1.Echelle = Dessin1.EchDessin
                E1.Matrice = Dessin1.Matrice
                E1.Profondeur = Dessin1.Profondeur
                If E1.ShowDialog() = DialogResult.OK Then
                    H = E1.PositionHorizontale
                    V = E1.PositionVerticale
                    F1 = New Coordonnées(H, V, Dessin1.Profondeur)
                    F1 = ModuleGéométrie.Replace(F1, Dessin1.Matrice, New Vecteur)
                    E1.Text = "POSITION"
                    Result = New Point3D(F1)
                    E1.Dispose()
                Else
                    E1.Dispose()
                    Exit Function
                End If
            End If
        End If

        'Affectation des nouvelles coordonnées en absolu
        X = Result.X
        Y = Result.Y
        Z = Result.Z

        'Coordonnées HV et vue en plan dans le repère local
        Result = Monter(Result, Dessin1.Matrice, New Vecteur)
        ' Monter maps the absolute point into the drawing frame, so H and V always match the final
        ' point, edited or not.
        H = Result.X
        V = Result.Y

        Sauf = New Collection
        Defpoint = True 'fin normale 
    End Function

    ''' <summary>
    ''' X to V are passed by value, so Defpoint's outputs stay local here. Each accepted point is
    ''' appended to the passing points. The whole curve is drawn only once there are more than two
    ''' points; before that only the new point is shown, though the curve is still tangented and
    ''' validated.
    ''' </summary>
    Private Sub CourbeMiCôLieu(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim Point As Coordonnées
        If Defpoint(X, Y, Z, H, V) Then
            Point = New Coordonnées(X, Y, Z)
            CourbeLT1.Lieu.Add(Point)
            If CourbeLT1.Lieu.Count > 2 Then
                EntitésSélectionnées = New Collection
                CourbeLT1.Tangenter(Nothing)
                CourbeLT1.Valider()
                Voir(CourbeLT1)
            Else
                CourbeLT1.Tangenter(Nothing)
                CourbeLT1.Valider()
                Voir(New Point3D(X, Y, Z))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the Bézier control network, but the curve is drawn as soon as two points
    ''' exist.
    ''' </summary>
    Private Sub CourbeBézierRéseau(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim Point As Coordonnées
        If Defpoint(X, Y, Z, H, V) Then
            Point = New Coordonnées(X, Y, Z)
            Bézier1.Réseau.Add(Point)
            If Bézier1.Réseau.Count > 1 Then
                EntitésSélectionnées = New Collection
                Bézier1.Valider()
                Voir(Bézier1)
            Else
                Voir(New Point3D(X, Y, Z))
            End If
        End If
    End Sub
    Private Sub MnuCourbeBézier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCourbeBézier.Click
        ' Mode selects which construction the next picks feed.
        Mode = "Courbe de Bézier"
        AfficheInfoBulle("Courbe de Bézier : Lieu des points du réseau")
        HelpProvider1.SetHelpKeyword(Me, "Courbe de Bézier (2D)")
    End Sub

    Private Sub MnuCourbeMiCô_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCourbeMiCô.Click
        Mode = "Courbe MiCô"
        AfficheInfoBulle("Courbe : Lieu des points de passage")
        HelpProvider1.SetHelpKeyword(Me, "Courbe MiCôSystème (2D)")
    End Sub
#End Region

#Region "PROCEDURES GENERALES DE LA PLANCHE"
    ''' <summary>
    ''' Eight corners of the space box are projected through the drawing matrix to find the extent
    ''' of the view. That extent chooses paper orientation and framing.
    ''' </summary>
    Public Sub Formatage()
        Dim X As Coordonnées
        Dim C1 As Coordonnées

        Dim Parcours As Collection
        Parcours = New Collection
        Parcours.Add(New Coordonnées(Espace.Xmini, Espace.Ymini, Espace.Zmini))
        Parcours.Add(New Coordonnées(Espace.Xmini, Espace.Ymini, Espace.Zmaxi))
        Parcours.Add(New Coordonnées(Espace.Xmini, Espace.Ymaxi, Espace.Zmini))
        Parcours.Add(New Coordonnées(Espace.Xmini, Espace.Ymaxi, Espace.Zmaxi))
        Parcours.Add(New Coordonnées(Espace.Xmaxi, Espace.Ymini, Espace.Zmini))
        Parcours.Add(New Coordonnées(Espace.Xmaxi, Espace.Ymini, Espace.Zmaxi))
        Parcours.Add(New Coordonnées(Espace.Xmaxi, Espace.Ymaxi, Espace.Zmini))
        Parcours.Add(New Coordonnées(Espace.Xmaxi, Espace.Ymaxi, Espace.Zmaxi))

        ' Focal is set to the centre of the space box.
        Focal.X = (Espace.Xmaxi + Espace.Xmini) / 2
        Focal.Y = (Espace.Ymaxi + Espace.Ymini) / 2
        Focal.Z = (Espace.Zmaxi + Espace.Zmini) / 2
        Dim Xmin, Xmax As Double
        Dim Ymin, Ymax As Double
        ' Start values that the first projected corner replaces, as long as its coordinates lie
        ' within ±1000000.
        Xmax = -1000000 : Xmin = 1000000
        Ymax = -1000000 : Ymin = 1000000

        'Orientation du papier selon l'orientation de l'espace
        For Each C1 In Parcours
            X = ModuleGéométrie.Déplace(C1, Dessin1.Matrice, New Vecteur)
            If X.X > Xmax Then Xmax = X.X
            If X.X < Xmin Then Xmin = X.X
            If X.Y > Ymax Then Ymax = X.Y
            If X.Y < Ymin Then Ymin = X.Y
        Next C1
        ' A view wider than tall gets landscape paper: width from PaperSize.Height. Sizes are in
        ' hundredths of an inch, so 827 becomes 827 × 25.4 / 100 ≈ 210 mm. Non-zero paper sizes
        ' are left as set.
        If Xmax - Xmin >= Ymax - Ymin Then
            If Dessin1.LargeurPapier = 0 Then Dessin1.LargeurPapier = Dessin1.PrintDocument1.DefaultPageSettings.PaperSize.Height * 25.4 / 100
            If Dessin1.HauteurPapier = 0 Then Dessin1.HauteurPapier = Dessin1.PrintDocument1.DefaultPageSettings.PaperSize.Width * 25.4 / 100
        Else
            If Dessin1.LargeurPapier = 0 Then Dessin1.LargeurPapier = Dessin1.PrintDocument1.DefaultPageSettings.PaperSize.Width * 25.4 / 100
            If Dessin1.HauteurPapier = 0 Then Dessin1.HauteurPapier = Dessin1.PrintDocument1.DefaultPageSettings.PaperSize.Height * 25.4 / 100
        End If

        ' A landscape sheet docks the toolbar on top, a portrait one on the left, and the drawing
        ' fills the remaining client area.
        If Dessin1.LargeurPapier > Dessin1.HauteurPapier Then
            BarreOutils.Dock = DockStyle.Top
            Dessin1.Top = BarreOutils.Height
            Dessin1.Height = Parent.ClientSize.Height - BarreOutils.Height
            Dessin1.Left = 0
            Dessin1.Width = Parent.ClientSize.Width
        Else
            BarreOutils.Dock = DockStyle.Left
            Dessin1.Top = 0
            Dessin1.Height = Parent.ClientSize.Height
            Dessin1.Left = BarreOutils.Width
            Dessin1.Width = Parent.ClientSize.Width - BarreOutils.Width
        End If

        ' The shared counter gives each formatted sheet a new number used in its title.
        NuméroPlanche += 1
        Me.Tag = NuméroPlanche
        Me.Text = "TITRE Planche N°" & Me.Tag
        Dessin1.Titre = Me.Text
        Dessin1.Cadrage(Xmin, Xmax, Ymin, Ymax)
        ' Guards the division when no ratio exists yet. Otherwise, e.g. PréciRep 6 and
        ' RapportGlobal 2, Près = 3 drawing units.
        If Dessin1.RapportGlobal = 0 Then
            Près = 3
        Else
            Près = PréciRep / Dessin1.RapportGlobal
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Formatage layout for the current parent size, then recomputes Près from the
    ''' ratio Dessin1.AdaptEcran leaves.
    ''' </summary>
    Public Sub AdaptEcran()
        If Dessin1.LargeurPapier > Dessin1.HauteurPapier Then
            BarreOutils.Dock = DockStyle.Top
            Dessin1.Top = BarreOutils.Height
            Dessin1.Height = Parent.ClientSize.Height - BarreOutils.Height
            Dessin1.Left = 0
            Dessin1.Width = Parent.ClientSize.Width
        Else
            BarreOutils.Dock = DockStyle.Left
            Dessin1.Top = 0
            Dessin1.Height = Parent.ClientSize.Height
            Dessin1.Left = BarreOutils.Width
            Dessin1.Width = Parent.ClientSize.Width - BarreOutils.Width
        End If
        Dessin1.AdaptEcran()
        Près = PréciRep / Dessin1.RapportGlobal
    End Sub

#End Region

End Class
