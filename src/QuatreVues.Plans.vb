' Interactive construction commands on the four-view form, each advancing one step per call and
' keeping what the user has already picked in shared form fields (Droite1, Point1 to Point3,
' Plan1, Sauf, Shift, Angle1) between calls. Each step passes a list of candidate kinds in str to
' Repère, then reads str as the kind that was found, with "Rien" when nothing matched. Once enough
' inputs are gathered, the routine builds a revolved surface or a plane, adds it to Géométrie,
' calls PetitPoucet and Refresh, and resets the shared fields so the next call starts a new
' construction. A pending Shift flag switches a command to a dialog asking for an angle or a
' distance.
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two calls: the first picks the axis into Droite1, and the second picks the profile
    ''' and sweeps it around that axis; Droite1.Visible tells which call this is.
    ''' </summary>
    Private Sub Révolution()
        Dim str As String
        Dim Dépl1 As Déplacement
        Static P1 As Object
        Dim P2 As Object
        Dim Angle As EditeurAngle
        Dim Rot As Double
        Dim Bar As Double
        If Not Droite1.Visible Then
            str = "Droite"
            ' Adding the axis's key to Sauf keeps the same line from being picked again as the
            ' profile at the second call.
            Rep = Repère(str, Où, Près, , Dans)
            If str = "Droite" Then
                Droite1 = Géométrie(Rep)
                Droite1.Visible = True
                Voir(Droite1)
                Sauf.Add(Rep)
            End If
        Else
            str = "Droite Cercle Courbe MiCô Courbe de Bézier"
            Rep = Repère(str, Où, Près, Sauf, Dans)
            If str = "Rien" Then Exit Sub

            P1 = Géométrie(Rep)
            Voir(P1)

            ' With Shift, the dialog opens on the previous Angle1; Cancel clears the selection but
            ' leaves Droite1 and Sauf set, so the next call asks for a profile again.
            If Shift Then
                Shift = False
                Angle = New EditeurAngle()
                Angle.Text = "ANGLE"
                Angle.Nombre = Angle1
                If Angle.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Angle1 = Angle.Nombre
                Else
                    EntitésSélectionnées = New Collection
                    Me.Refresh()
                    Angle.Dispose()
                    Exit Sub
                End If
                Angle.Dispose()
            Else
                ' Without Shift the sweep is a full turn.
                Angle1 = 2 * Math.PI
            End If
            Surface1 = New Surface(New Collection)
            Surface1.Génératrices.Add(P1)
            ' Intermediate copies are made every π/12 up to |Angle1| − π/24. For a full turn the
            ' loop runs from π/12 to 23π/12, which gives 23 copies; with the original and the
            ' final copy that makes 25 generators. For π/2 it gives 5 copies and 7 generators. The
            ' half-step margin keeps a loop copy from landing on the final angle.
            Bar = Math.Abs(Angle1) - Math.PI / 24
            For Rot = Math.PI / 12 To Bar Step Math.PI / 12
                ' The loop counts on |Angle1|, so a negative angle is handled by negating each
                ' step.
                If Angle1 < 0 Then
                    Dépl1 = New Déplacement(Droite1, -Rot)
                Else
                    Dépl1 = New Déplacement(Droite1, Rot)
                End If
                P2 = Monter(P1, Dépl1.Matrice, Dépl1.Vecteur)
                Surface1.Génératrices.Add(P2)
            Next
            ' The last generator is placed exactly at Angle1, so the end of the sweep does not
            ' depend on the accumulated loop steps.
            Dépl1 = New Déplacement(Droite1, Angle1)
            P2 = Monter(P1, Dépl1.Matrice, Dépl1.Vecteur)
            Surface1.Génératrices.Add(P2)
            Surface1.Valider()
            Surface1.Visible = True
            Géométrie.Add(Surface1)
            PetitPoucet()
            Me.Refresh()
            ' Resets the axis, the exclusion list, the static P1 and the surface, so the next call
            ' starts again at the axis pick.
            Droite1 = New Droite(0, 1)
            Sauf = New Collection
            P1 = Nothing
            Surface1 = New Surface(New Collection)
        End If
    End Sub
    ''' <summary>
    ''' Builds a plane from one point and one line, which may be picked in either order over several
    ''' calls; each call offers only the kinds not yet held.
    ''' </summary>
    Private Sub PlanPointDroite(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim str As String

        str = ""
        If Not Point1.Visible Then
            str = str & "Point Origine Extrémité Centre"
        End If
        If Not Droite1.Visible Then
            str = str & "Droite Axe"
        End If
        ' With no view, no pick is made and the call goes straight to the point handling below
        ' with the Point1 already held.
        If Vue Is Nothing Then
            str = "Point"
        Else
            Rep = Repère(str, Où, Près, , Dans)
            ' Snap locations (origin, end, centre) become a new Point3D at Où, while a picked
            ' Point entity is reused as it is.
            If str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
                Point1 = New Point3D(Où)
            ElseIf str = "Point" Then
                Point1 = Géométrie(Rep)
                Point1.Visible = True
            ElseIf str = "Rien" Then
                ' An empty pick still counts as a point when PointageOK accepts the click
                ' coordinates.
                If PointageOK(Vue, X, Y, Z) Then str = "Point"
            End If
        End If
        If str = "Point" Or str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
            EffaceRappel()
            Point1.Visible = True
            Voir(Point1)
        End If
        If str = "Droite" Then
            Droite1 = Géométrie(Rep)
            Droite1.Visible = True
            Voir(Droite1)

        ElseIf str = "AxeX" Then
            ' The axis choices build a line spanning the Espace bounds along that axis, for
            ' example from Xmini to Xmaxi for AxeX.
            Droite1 = New Droite(0, 1)
            Droite1.Pt0.X = Espace.Xmini
            Droite1.Pt1.X = Espace.Xmaxi
            Voir(Droite1)
            Droite1.Visible = True
        ElseIf str = "AxeY" Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0.Y = Espace.Ymini
            Droite1.Pt1.Y = Espace.Ymaxi
            Voir(Droite1)
            Droite1.Visible = True
        ElseIf str = "AxeZ" Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0.Z = Espace.Zmini
            Droite1.Pt1.Z = Espace.Zmaxi
            Voir(Droite1)
            Droite1.Visible = True
        End If
        ' Both inputs held: the plane goes through the point and takes the line's Pt0→Pt1
        ' direction as its vector, then both fields are reset.
        If Point1.Visible And Droite1.Visible Then
            Plan1 = New Plan(Point1.Coor, New Vecteur(Droite1.Pt0, Droite1.Pt1))
            Géométrie.Add(Plan1)
            PetitPoucet()
            Point1 = Nothing
            Droite1 = New Droite(0, 1)
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Collects three points over three calls, into Point2, then Point3, and on the third call
    ''' builds the plane with Point1 as the last point.
    ''' </summary>
    Private Sub Plan3Points(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim str As String

        str = ""
        If Vue Is Nothing Then
            str = "Point"
        Else
            str = "Point Origine Extrémité Centre"
            ' Sauf holds the points already picked, so the same point entity cannot be chosen
            ' twice.
            Rep = Repère(str, Où, Près, Sauf, Dans)
            If str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
                Point1 = New Point3D(Où)
            ElseIf str = "Point" Then
                Point1 = Géométrie(Rep)
                Point1.Visible = True
                Sauf.Add(Rep)
            ElseIf str = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then str = "Point"
            End If
        End If
        If str = "Point" Or str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
            EffaceRappel()
            Voir(Point1)
            Point1.Visible = True
            If Not Point2.Visible Then
                Point2 = Point1
            ElseIf Not Point3.Visible Then
                Point3 = Point1
            Else
                ' The Plan constructor leaves Plan1 not visible for coincident or collinear
                ' points; in that case the user is warned and nothing is added.
                Plan1 = New Plan(Point2.Coor, Point3.Coor, Point1.Coor)
                If Not Plan1.Visible Then
                    MsgBox("Points confondus ou alignés", MsgBoxStyle.Information, "ATTENTION")
                Else
                    Géométrie.Add(Plan1)
                    PetitPoucet()
                    Plan1 = Nothing
                End If
                Me.Refresh()
                ' The state is reset whether or not the plane was valid, so the next call starts
                ' again from the first point.
                Sauf = New Collection
                Point1 = Nothing
                Point2 = Nothing
                Point3 = Nothing
                EntitésSélectionnées = New Collection
                Me.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes a plane in one step from a picked circle, copying the circle's orientation matrix and
    ''' offset vector.
    ''' </summary>
    Private Sub PlanCercle()
        Dim str As String
        str = "Cercle"
        Rep = Repère(str, Où, Près, , Dans)
        If str = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            ' Plan1 is cleared, then its fields are filled from Cercle1.
            Plan1 = Nothing
            Plan1.Matrice = Cercle1.Matrice
            Plan1.Décalage = Cercle1.Vecteur
            Plan1.Couleur = CouleurPlan
            Plan1.Visible = True
            Géométrie.Add(Plan1)
            PetitPoucet()
            Me.Refresh()
            Plan1 = Nothing
            Cercle1 = New Cercle(0, 2 * Math.PI)
        End If
    End Sub
    ''' <summary>
    ''' Builds a plane parallel to a picked plane, either offset by a typed distance (Shift) or
    ''' moved through a picked point; the point and the plane may come in separate calls.
    ''' </summary>
    Private Sub PlanParallèle(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim str As String
        Dim D As Double
        Dim Editeur As EditeurLongueur

        Editeur = New EditeurLongueur
        str = ""
        If Vue Is Nothing Then
            str = "Point"
        Else
            ' Only the kinds not yet held are offered.
            If Not Point1.Visible Then str = str & "Point Origine Extrémité Centre"
            If Not Plan1.Visible Then str = str & "Plan"
            Rep = Repère(str, Où, Près, , Dans)
            If str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
                Point1 = New Point3D(Où)
            ElseIf str = "Point" Then
                Point1 = Géométrie(Rep)
                Point1.Visible = True
            ElseIf str = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then str = "Point"
            ElseIf str = "Plan" Then
                Plan1 = Géométrie(Rep)
                Plan1.Visible = True
                Voir(Plan1)
            End If

        End If
        If str = "Point" Or str = "Origine" Or str = "Extrémité" Or str = "Centre" Then
            EntitésSélectionnées = New Collection
            Point1.Visible = True
            Voir(Point1)
        End If
        ' Nothing is built until a plane is held; a lone point just waits for the next call.
        If Plan1.Visible Then
            If Shift Then
                Shift = False
                Editeur.Text = "DISTANCE"
                Editeur.Aide("Plan parallèle")
                ' The dialog is prefilled with the point-to-plane distance when a point is held. A
                ' zero distance reopens the dialog, and Cancel resets and leaves.
                Do
                    If Point1.Visible Then
                        Editeur.Nombre = DistPtPln(Point1, Plan1)
                    End If
                    If Editeur.ShowDialog = Windows.Forms.DialogResult.OK Then
                        D = Editeur.Nombre
                    Else
                        D = 1
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Point1 = Nothing
                        Plan1 = Nothing
                        Editeur.Dispose()
                        Exit Sub
                    End If
                Loop Until D <> 0
                If D <> 0 Then
                    ' Row 2 of Matrice gives the offset direction. With row 2 = (0, 0, 1) and D =
                    ' 5, Décalage moves by (0, 0, 5).
                    Plan1.Décalage.X = Plan1.Décalage.X + D * Plan1.Matrice(2, 0)
                    Plan1.Décalage.Y = Plan1.Décalage.Y + D * Plan1.Matrice(2, 1)
                    Plan1.Décalage.Z = Plan1.Décalage.Z + D * Plan1.Matrice(2, 2)
                    Plan1.Couleur = CouleurPlan
                    Plan1.Style = StyleContinu
                    Géométrie.Add(Plan1)
                    PetitPoucet()
                    Me.Refresh()
                    Point1 = Nothing
                    Plan1 = Nothing
                Else
                    EntitésSélectionnées = New Collection
                    Me.Refresh()
                    Point1 = Nothing
                    Plan1 = Nothing
                    Exit Sub
                End If
            ElseIf Point1.Visible Then
                ' A point lying on the plane (within 0.001) would give the same plane, so a
                ' non-zero distance is asked for instead.
                If Math.Abs(DistPtPln(Point1, Plan1)) < 0.001 Then
                    Editeur.Text = "DISTANCE"
                    Editeur.Nombre = DistPtPln(Point1, Plan1)
                    Do
                        If Editeur.ShowDialog = Windows.Forms.DialogResult.OK Then
                            D = Editeur.Nombre
                        Else
                            D = 1
                            EntitésSélectionnées = New Collection
                            Me.Refresh()
                            Point1 = Nothing
                            Plan1 = Nothing
                            Editeur.Dispose()
                            Exit Sub
                        End If
                    Loop Until D <> 0
                    If D <> 0 Then
                        Plan1.Décalage.X = Plan1.Décalage.X + D * Plan1.Matrice(2, 0)
                        Plan1.Décalage.Y = Plan1.Décalage.Y + D * Plan1.Matrice(2, 1)
                        Plan1.Décalage.Z = Plan1.Décalage.Z + D * Plan1.Matrice(2, 2)
                        Plan1.Couleur = CouleurPlan
                        Plan1.Style = StyleContinu
                        Géométrie.Add(Plan1)
                        PetitPoucet()
                        Me.Refresh()
                        Point1 = Nothing
                        Plan1 = Nothing
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Point1 = Nothing
                        Plan1 = Nothing
                        Exit Sub
                    End If
                Else
                    ' Otherwise the plane keeps its orientation and its offset is moved to the
                    ' point, so it passes through it.
                    Plan1.Décalage.X = Point1.X
                    Plan1.Décalage.Y = Point1.Y
                    Plan1.Décalage.Z = Point1.Z
                    Plan1.Couleur = CouleurPlan
                    Plan1.Style = StyleContinu
                    Géométrie.Add(Plan1)
                    PetitPoucet()
                    Point1 = Nothing
                    Plan1 = Nothing
                    Me.Refresh()
                End If
            End If
        End If
        ' Disposes the editor on the paths that reach the end of the routine.
        Editeur.Dispose()
    End Sub
    ''' <summary>
    ''' Builds, in one pick, a plane through Où whose vector follows the picked line, the circle's
    ''' tangent direction or the curve segment under the pick.
    ''' </summary>
    Private Sub PlanPerpendiculaire()
        Dim str As String
        Dim Vect, Axe, Produit As Vecteur
        Dim Px As Integer
        Dim Pu As Double
        Dim Sg1 As Droite

        str = "Droite Cercle Courbe MiCô Courbe de Bézier"
        Rep = Repère(str, Où, Près, , Dans)
        If str = "Droite" Then
            Droite1 = Géométrie(Rep)
            Vect = New Vecteur(Droite1.Pt0, Droite1.Pt1)
            Plan1 = New Plan(Où, Vect)
            Plan1.Visible = True
            Géométrie.Add(Plan1)
            PetitPoucet()
            Plan1 = Nothing
            Droite1 = New Droite(0, 1)
            Me.Refresh()
        End If
        If str = "Cercle" Then
            Cercle1 = Géométrie(Rep)
            ' The cross product of the circle's matrix row 2 with the centre→Où vector is used.
            ' For row 2 = (0, 0, 1) and centre→Où = (1, 0, 0), Produit = (0, 1, 0).
            Vect = New Vecteur(Cercle1.Matrice(2, 0), Cercle1.Matrice(2, 1), Cercle1.Matrice(2, 2))
            Axe = New Vecteur(Cercle1.Centre.Coor, Où)
            Produit = ProdVect(Vect, Axe)
            Plan1 = New Plan(Où, Produit)
            Plan1.Visible = True
            Géométrie.Add(Plan1)
            PetitPoucet()
            Plan1 = Nothing
            Cercle1 = New Cercle(0, 2 * Math.PI)
            Me.Refresh()
        End If
        If str = "Courbe MiCô" Then
            CourbeLT1 = Géométrie(Rep)
            Px = 0
            Sg1 = New Droite(0, 1)
            ' Walks the segments from Points(1)–Points(2) onward. Since And binds tighter than Or,
            ' the loop stops at the first segment whose Upoint result for Où lies in [0, 1], or
            ' else at the last segment.
            Do
                Px = Px + 1
                Sg1.Pt0 = CourbeLT1.Points(Px)
                Sg1.Pt1 = CourbeLT1.Points(Px + 1)
                Pu = Sg1.Upoint(Où)
            Loop Until Px = CourbeLT1.Points.Count - 1 Or Pu >= 0 And Pu <= 1
            Vect = New Vecteur(Sg1.Pt0, Sg1.Pt1)
            Plan1 = New Plan(Où, Vect)
            Plan1.Visible = True
            Géométrie.Add(Plan1)
            PetitPoucet()
            Plan1 = Nothing
            CourbeLT1 = New CourbeLT(New Collection)
            Me.Refresh()
        End If
        If str = "Courbe de Bézier" Then
            Bézier1 = Géométrie(Rep)
            Px = 0
            Sg1 = New Droite(0, 1)
            ' Same segment search as for Courbe MiCô, using the Bézier's indexed points and
            ' NbPoints.
            Do
                Px = Px + 1
                Sg1.Pt0 = Bézier1(Px)
                Sg1.Pt1 = Bézier1(Px + 1)
                Pu = Sg1.Upoint(Où)
            Loop Until Px = Bézier1.NbPoints - 1 Or Pu >= 0 And Pu <= 1
            Vect = New Vecteur(Sg1.Pt0, Sg1.Pt1)
            Plan1 = New Plan(Où, Vect)
            Plan1.Visible = True
            Géométrie.Add(Plan1)
            PetitPoucet()
            Plan1 = Nothing
            Bézier1 = New Bézier(New Collection)
            Me.Refresh()
        End If

    End Sub

End Class
