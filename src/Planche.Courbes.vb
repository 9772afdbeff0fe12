' Provides the drawing form's curve-editing commands: offset curves, conversion to MiCô curves,
' display of a MiCô curve's points and tangents or a Bézier's control net, and splitting an entity
' at a point. Each handler gets the click position (X, Y, Z, H, V) and asks Repère for the
' Géométrie index of a nearby entity of the kinds named in a string. Multi-click commands keep the
' picked entity and point in form fields such as Bézier1, CourbeLT1, Droite1, Cercle1 and Point1,
' and test their Visible flags to know which step has been reached. When such a command finishes
' or is cancelled, those fields are reset and the form is redrawn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class Planche
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the Géométrie index of the entity picked on the first Segmenter click, because Rep is
    ''' overwritten by the Repère call made on the point click. The split at the end removes the
    ''' entity through this index.
    ''' </summary>
    Dim r As Integer
#Region " Evènements "
    Private Sub MnuModifierSegmenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuModifierSegmenter.Click
        Mode = "Segmenter"
        HelpProvider1.SetHelpKeyword(Me, "Segmenter")
        AfficheInfoBulle("SEGMENTER : Sélectionner une" & vbCr & "droite, un cercle ou une courbe," & vbCr & " et un point de coupure")
        Me.ContextMenu = Me.MenuSélectionner
        ' Segmenter reads this list of accepted kinds and passes it to Repère. Convertir reads the
        ' same field.
        Entités = "Droite Cercle Courbe de Bézier Courbe MiCô"
    End Sub
#End Region
#Region " Méthodes "
    ''' <summary>
    ''' Two clicks are needed, in either order: one picks a Bézier or MiCô curve and the other
    ''' defines a point on the side of the offset. Once both are held, a distance is asked for and
    ''' the offset curve is added.
    ''' </summary>
    Private Sub CourbeParallèle(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim D As Double
        Dim Rép As String = ""

        ' While no curve is held, Rép names both curve kinds so Repère can pick one. Once a curve
        ' is held, Rép stays empty, no curve branch matches, and the click defines the point
        ' instead.
        If Not Bézier1.Visible And Not CourbeLT1.Visible Then Rép = "Courbe de Bézier Courbe MiCô"
        Rep = Repère(Rép, Où, Près, , Dans)
        If Rép = "Courbe de Bézier" Then
            Bézier1 = CType(Géométrie.Item(Rep), Bézier)
            Voir(Bézier1)
        ElseIf Rép = "Courbe MiCô" Then
            CourbeLT1 = CType(Géométrie.Item(Rep), CourbeLT)
            Voir(CourbeLT1)
        Else
            If Not Point1.Visible Then
                If Defpoint(X, Y, Z, H, V) Then
                    Point1 = New Point3D(X, Y, Z)
                    Point1.Visible = True
                    Voir(Point1)
                End If
            End If
        End If

        ' The dialog is prefilled with the current point-to-curve distance, so OK without editing
        ' gives an offset through the point. Cancel sets D to 0, which adds nothing and only
        ' clears the selection.
        If Point1.Visible And Bézier1.Visible Then
            D = DistPtElément(Point1.Coor, Bézier1)
            Dim V1 As New EditeurLongueur
            V1.Aide("Courbe parallèle (2D)")
            V1.Text = "DISTANCE"
            V1.Nombre = D
            If V1.ShowDialog = DialogResult.OK Then
                D = V1.Nombre
            Else
                D = 0
            End If
            V1.Dispose()
            If D <> 0 Then
                ' Parallèle always returns a CourbeLT, even for a Bézier source.
                Dim T As CourbeLT = Bézier1.Parallèle(D, Point1.Coor, Dessin1)
                Géométrie.Add(T)
                PetitPoucet()
            Else
                EntitésSélectionnées = New Collection
            End If

            ' Bézier1 gets an object built from an empty collection rather than Nothing, because
            ' the next call reads Bézier1.Visible.
            Point1 = Nothing : Bézier1 = New Bézier(New Collection)
            Refresh()
        End If

        ' This does the same as the Bézier branch, for a held MiCô curve.
        If Point1.Visible And CourbeLT1.Visible Then
            D = DistPtElément(Point1.Coor, CourbeLT1)
            Dim V2 As New EditeurLongueur
            V2.Aide("Courbe parallèle (2D)")
            V2.Text = "DISTANCE"
            V2.Nombre = D
            If V2.ShowDialog = DialogResult.OK Then
                D = V2.Nombre
            Else
                D = 0
            End If
            V2.Dispose()
            If D <> 0 Then
                Dim T As CourbeLT = CourbeLT1.Parallèle(D, Point1.Coor, Dessin1)
                Géométrie.Add(T)
                PetitPoucet()
            Else
                EntitésSélectionnées = New Collection
            End If

            Point1 = Nothing : CourbeLT1 = New CourbeLT(New Collection)
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' A single click replaces the picked Bézier curve with its MiCô form.
    ''' </summary>
    Private Sub ConvertirBézier(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim B As Bézier
        Dim T As CourbeLT
        Dim Entité As String = "Courbe de Bézier"

        Rep = Repère(Entité, Où, Près, , Dans)
        ' Entité is read after Repère to check that a Bézier was found. Otherwise Géométrie is
        ' left unchanged.
        If Entité = "Courbe de Bézier" Then
            B = CType(Géométrie.Item(Rep), Bézier)
            T = B.MiCô
            ' The converted curve is added before the original is removed by its index Rep.
            Géométrie.Add(T)
            Géométrie.Remove(Rep)
            PetitPoucet()
            Refresh()
            MsgBox("La courbe a été convertie")
        End If
    End Sub
    Private Sub ConvertirCercle(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim C As Cercle
        Dim T As CourbeLT
        Dim Entité As String = "Cercle"

        Rep = Repère(Entité, Où, Près, , Dans)
        If Entité = "Cercle" Then
            C = CType(Géométrie.Item(Rep), Cercle)
            T = C.MiCô
            Géométrie.Add(T)
            Géométrie.Remove(Rep)
            PetitPoucet()
            Refresh()
            MsgBox("Le cercle a été converti en courbe MiCô")
        End If
    End Sub
    ''' <summary>
    ''' This is the general conversion, driven by the kinds in Entités. Lines, circles and Bézier
    ''' curves become MiCô curves with the same add-then-remove steps.
    ''' </summary>
    Private Sub Convertir(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim D As Droite
        Dim C As Cercle
        Dim B As Bézier
        Dim T As CourbeLT
        Dim Entité As String = Entités

        Rep = Repère(Entité, Où, Près, , Dans)
        ' The kind read back from Repère chooses the branch. "Courbe MiCô", which the Segmenter
        ' menu puts in Entités, has no case here, so picking one leaves the drawing unchanged.
        Select Case Entité
            Case "Droite"
                D = CType(Géométrie.Item(Rep), Droite)
                T = D.MiCô
                Géométrie.Add(T)
                Géométrie.Remove(Rep)
                PetitPoucet()
                Refresh()
                MsgBox("La droite a été convertie en courbe de MiCô")
            Case "Cercle"
                C = CType(Géométrie.Item(Rep), Cercle)
                T = C.MiCô
                Géométrie.Add(T)
                Géométrie.Remove(Rep)
                PetitPoucet()
                Refresh()
                MsgBox("Le cercle a été converti en courbe de MiCô")
            Case "Courbe de Bézier"
                B = CType(Géométrie.Item(Rep), Bézier)
                T = B.MiCô
                Géométrie.Add(T)
                Géométrie.Remove(Rep)
                PetitPoucet()
                Refresh()
                MsgBox("La courbe de Bézier a été convertie en courbe de MiCô")
        End Select
    End Sub
    ''' <summary>
    ''' Adds a blue Point3D for each point in the picked MiCô curve's Lieu, so its construction
    ''' points show on screen.
    ''' </summary>
    Private Sub LieuMiCô(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim P3 As New Point3D
        Dim P As Coordonnées
        Dim T As CourbeLT
        Dim Entité As String = "Courbe MiCô"

        Rep = Repère(Entité, Où, Près, , Dans)
        If Entité = "Courbe MiCô" Then
            T = CType(Géométrie.Item(Rep), CourbeLT)
            ' Lieu is read with 1-based indices, from 1 to Count.
            For I As Integer = 1 To T.Lieu.Count
                P = CType(T.Lieu.Item(I), Coordonnées)
                P3 = New Point3D(P)
                P3.Couleur = Color.Blue
                P3.Visible = True
                Géométrie.Add(P3)
            Next
            PetitPoucet()
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Draws the two end tangents of each piece of the picked MiCô curve: blue at the start point
    ''' and green at the end point.
    ''' </summary>
    Private Sub TgMiCô(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim T As CourbeLT
        Dim P3 As Coordonnées
        Dim P4 As New Coordonnées
        Dim D As Droite
        Dim Entité As String = "Courbe MiCô"

        Rep = Repère(Entité, Où, Près, , Dans)
        If Entité = "Courbe MiCô" Then
            T = CType(Géométrie.Item(Rep), CourbeLT)
            For I As Integer = 1 To T.Tangentes0.Count
                P3 = CType(T.Lieu.Item(I), Coordonnées)
                P4.X = P3.X + T.Tangentes0.Item(I).X / 2
                P4.Y = P3.Y + T.Tangentes0.Item(I).Y / 2
                P4.Z = P3.Z + T.Tangentes0.Item(I).Z / 2
                D = New Droite(0, 1)
                D.Pt0 = P3
                D.Pt1 = P4
                D.Couleur = Color.Blue
                D.Visible = True
                Géométrie.Add(D)
                P3 = CType(T.Lieu.Item(I + 1), Coordonnées)
                ' The end tangent is subtracted, so the green line points back into the piece. For
                ' example, Lieu(I+1) = (4,0,0) and Tangentes1(I) = (2,0,0) give a line to (3,0,0).
                P4.X = P3.X - T.Tangentes1.Item(I).X / 2
                P4.Y = P3.Y - T.Tangentes1.Item(I).Y / 2
                P4.Z = P3.Z - T.Tangentes1.Item(I).Z / 2
                D = New Droite(0, 1)
                D.Pt0 = P3
                D.Pt1 = P4
                D.Couleur = Color.Green
                D.Visible = True
                Géométrie.Add(D)
            Next
            PetitPoucet()
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Adds blue lines joining consecutive points of the picked Bézier curve's Réseau, drawing its
    ''' control polygon.
    ''' </summary>
    Private Sub RéseauBézier(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim B As Bézier
        Dim P3 As Coordonnées
        Dim D As Droite
        Dim Entité As String = "Courbe de Bézier"

        Rep = Repère(Entité, Où, Près, , Dans)
        If Entité = "Courbe de Bézier" Then
            B = CType(Géométrie.Item(Rep), Bézier)
            ' Count − 1 lines are drawn: four control points give three lines, and zero or one
            ' point gives none.
            For I As Integer = 1 To B.Réseau.Count - 1
                D = New Droite(0, 1)
                P3 = CType(B.Réseau.Item(I), Coordonnées)
                D.Pt0 = P3
                P3 = CType(B.Réseau.Item(I + 1), Coordonnées)
                D.Pt1 = P3
                D.Couleur = Color.Blue
                D.Visible = True
                Géométrie.Add(D)
            Next
            PetitPoucet()
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' The first click picks a line, circle, Bézier or MiCô curve. The next click defines the cut
    ''' point, after which the entity is replaced by its two parts.
    ''' </summary>
    Private Sub Segmenter(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
        Dim dDroite, dCercle, dCourbeLT As Double
        Dim Entité As String = Entités

        ' Once an entity is held, Entité becomes "Rien", which sends the click to the point
        ' definition in the "Rien" case.
        If Droite1.Visible Or Cercle1.Visible Or Bézier1.Visible Or CourbeLT1.Visible Then Entité = "Rien"
        Rep = Repère(Entité, Où, Près, Sauf, Dans)
        ' Each index found is added to Sauf, which is passed to Repère as an exclusion list. Sauf
        ' is emptied when the split ends.
        Sauf.Add(Rep)
        Select Case Entité
            Case "Rien"
                If Defpoint(X, Y, Z, H, V) Then
                    Point1 = New Point3D(X, Y, Z)
                    Point1.Visible = True
                    Voir(Point1)
                End If
            Case "Droite"
                Droite1 = CType(Géométrie.Item(Rep), Droite)
                Voir(Droite1)
                r = Rep
            Case "Cercle"
                Cercle1 = CType(Géométrie.Item(Rep), Cercle)
                Voir(Cercle1)
                r = Rep
            Case "Courbe de Bézier"
                Bézier1 = CType(Géométrie.Item(Rep), Bézier)
                Voir(Bézier1)
                r = Rep
            Case "Courbe MiCô"
                CourbeLT1 = CType(Géométrie.Item(Rep), CourbeLT)
                Voir(CourbeLT1)
                r = Rep
        End Select

        If Point1.Visible = True Then
            If Droite1.Visible = True Then
                dDroite = Droite1.Upoint(Point1.Coor)
                ' The parameter must lie strictly inside the segment. For example, with u0 = 0 and
                ' u1 = 1, a value of 0.5 splits the line, while 0 or 1 only clears the selection.
                If dDroite > Droite1.u0 And dDroite < Droite1.u1 Then
                    Dim D0 As New Droite(0, 1), D1 As New Droite(0, 1)
                    D0.Pt0 = Droite1.Origine.Coor
                    ' Droite1(dDroite) gives the point at that parameter, so both new lines share
                    ' exactly that point.
                    D0.Pt1 = Droite1(dDroite)
                    D0.Couleur = Droite1.Couleur
                    D0.Largeur = Droite1.Largeur
                    D0.Style = Droite1.Style
                    D0.Visible = True

                    D1.Pt0 = Droite1(dDroite)
                    D1.Pt1 = Droite1.Extrémité.Coor
                    D1.Couleur = Droite1.Couleur
                    D1.Largeur = Droite1.Largeur
                    D1.Style = Droite1.Style
                    D1.Visible = True

                    Géométrie.Remove(r)
                    Géométrie.Add(D0)
                    Géométrie.Add(D1)
                    PetitPoucet()
                Else
                    EntitésSélectionnées = New Collection
                End If
                Point1 = Nothing : Droite1 = New Droite(0, 1) : Sauf = New Collection
                Refresh()
            End If
            If Cercle1.Visible = True Then
                dCercle = Cercle1(Point1.Coor)
                ' And binds tighter than Or, so the angle passes when it lies strictly between
                ' Alpha0 and Alpha1 in either order. For example, Alpha0 = 0 and Alpha1 = π accept
                ' π/2.
                If dCercle > Cercle1.Alpha0 And dCercle < Cercle1.Alpha1 Or dCercle < Cercle1.Alpha0 And dCercle > Cercle1.Alpha1 Then
                    Dim C0 As Cercle, C1 As Cercle
                    ' Both arcs copy the frame, radius and look of the source, meeting at the cut
                    ' angle.
                    C0 = New Cercle(Cercle1.Alpha0, dCercle)
                    C0.Matrice = Cercle1.Matrice : C0.Vecteur = Cercle1.Vecteur : C0.Rayon = Cercle1.Rayon
                    C0.Style = Cercle1.Style : C0.Couleur = Cercle1.Couleur : C0.Largeur = Cercle1.Largeur
                    C0.Visible = True : C0.Valider(36)

                    C1 = New Cercle(dCercle, Cercle1.Alpha1)
                    C1.Matrice = Cercle1.Matrice : C1.Vecteur = Cercle1.Vecteur : C1.Rayon = Cercle1.Rayon
                    C1.Style = Cercle1.Style : C1.Couleur = Cercle1.Couleur : C1.Largeur = Cercle1.Largeur
                    C1.Visible = True : C1.Valider(36)

                    Géométrie.Remove(r)
                    Géométrie.Add(C0)
                    Géométrie.Add(C1)

                    PetitPoucet()
                Else
                    EntitésSélectionnées = New Collection
                End If
                Point1 = Nothing : Cercle1 = New Cercle(0, 2 * PI) : Sauf = New Collection
                Refresh()
            End If

            If Bézier1.Visible = True Then
                ' A Bézier is first turned into a MiCô curve so that the next block splits it. The
                ' original Bézier is still removed through r.
                CourbeLT1 = Bézier1.MiCô : CourbeLT1.Visible = True : Bézier1 = Nothing
            End If

            If CourbeLT1.Visible = True Then
                dCourbeLT = CourbeLT1.Upoint(Point1.Coor)
                ' The curve parameter runs over the open interval (0, 1). A cut at an end point
                ' clears the selection instead of splitting.
                If dCourbeLT > 0 And dCourbeLT < 1 Then
                    Dim C0, C1 As CourbeLT
                    C0 = CourbeLT1 : C1 = CourbeLT1
                    ' Each part is limited at the cut point with the curve's first Lieu point as
                    ' reference. The flag chooses which side each part keeps.
                    C0.limiter(Point1.Coor, CType(CourbeLT1.Lieu.Item(1), Coordonnées), False)
                    C1.limiter(Point1.Coor, CType(CourbeLT1.Lieu.Item(1), Coordonnées), True)
                    Géométrie.Remove(r)
                    Géométrie.Add(C0)
                    Géométrie.Add(C1)

                    PetitPoucet()
                Else
                    EntitésSélectionnées = New Collection
                End If
                ' All the step state is reset so the next click starts a new split.
                Point1 = Nothing : CourbeLT1 = New CourbeLT(New Collection) : Sauf = New Collection
                Refresh()
            End If
        End If
    End Sub
#End Region
End Class
