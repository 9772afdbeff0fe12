' Interactive handlers on the four-view form that build lines and circles from successive picks.
' Each call handles one pick: Repère looks near the clicked spot (Où, Près, Dans) for an entity
' whose kind is in the space-separated Type list, reports the kind it found back through Type, and
' leaves that entity's key in Geometrie in Rep. Picks build up in the form fields Point1, Droite1,
' Plan1 and Cercle1, and their Visible flags decide which kinds the next pick accepts. Once all
' inputs are held, the method adds the new entity to Géométrie, calls PetitPoucet, replaces the
' used fields with fresh objects, empties Sauf and refreshes the form.
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports Vallevo.ModuleGéométrie

Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds a line through a point, parallel to a picked line or axis. While no line is held, the
    ''' pick may be a line or an axis; the point comes from PointageOK on the typed or clicked X, Y,
    ''' Z, so it can come before or after the line.
    ''' </summary>
    Private Sub DroiteParallèle(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim Type As String = ""
        If Not Droite1.Visible Then Type = "Droite Axe"
        Rep = Repère(Type, Où, Près, Sauf, Dans)
        If Type = "Droite" Then
            Droite1 = Géométrie.Item(Rep)
            Voir(Droite1)
            ' The key goes into Sauf, which is passed to each Repère call of this construction and
            ' emptied when the construction ends.
            Sauf.Add(Rep)
        ElseIf Type = "AxeX" Then
            ' An axis becomes a segment spanning the Espace bounds on its own coordinate, with the
            ' other two coordinates at zero.
            Droite1.Pt0 = New Coordonnées(Espace.Xmini, 0, 0)
            Droite1.Pt1 = New Coordonnées(Espace.Xmaxi, 0, 0)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "AxeY" Then
            Droite1.Pt0 = New Coordonnées(0, Espace.Ymini, 0)
            Droite1.Pt1 = New Coordonnées(0, Espace.Ymaxi, 0)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "AxeZ" Then
            Droite1.Pt0 = New Coordonnées(0, 0, Espace.Zmini)
            Droite1.Pt1 = New Coordonnées(0, 0, Espace.Zmaxi)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Not Point1.Visible Then
            If PointageOK(Vue, X, Y, Z) Then Voir(Point1)
        End If
        If Point1.Visible And Droite1.Visible Then
            ' With Vecteur(a, b) taken as b − a, adding (n + r) / 2 to both ends centres the
            ' segment on the point and keeps its direction and length. For example, line
            ' (0,0,0)–(10,0,0) and point (3,4,0) give n = (3,4,0) and r = (-7,4,0), so both ends
            ' move by (-2,4,0), to (-2,4,0) and (8,4,0).
            Dim n As New Vecteur(Droite1.Pt0, Point1.Coor)
            Dim r As New Vecteur(Droite1.Pt1, Point1.Coor)
            Droite1.Pt0.X += (n.X + r.X) / 2 : Droite1.Pt0.Y += (n.Y + r.Y) / 2 : Droite1.Pt0.Z += (n.Z + r.Z) / 2
            Droite1.Pt1.X += (n.X + r.X) / 2 : Droite1.Pt1.Y += (n.Y + r.Y) / 2 : Droite1.Pt1.Z += (n.Z + r.Z) / 2
            Droite1.Visible = True
            Droite1.Couleur = CouleurParDéfaut : Droite1.Style = StyleContinu
            Géométrie.Add(Droite1) : PetitPoucet()
            Point1 = New Point3D : Droite1 = New Droite(0, 1)
            Sauf = New Collection
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Builds a line through a point, perpendicular to a line, axis, plane or circle. The entity is
    ''' picked only while none of those three fields is held, the point comes from PointageOK, and
    ''' the result normally joins the point to its projection on the entity.
    ''' </summary>
    Private Sub DroitePerpendiculaire(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim Type As String = "" : If Not Droite1.Visible And Not Plan1.Visible And Not Cercle1.Visible Then Type &= "Droite Cercle Plan Axe"
        Rep = Repère(Type, Où, Près, Sauf, Dans)
        If Type = "Droite" Then
            Droite1 = Géométrie.Item(Rep) : Sauf.Add(Rep)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "AxeX" Then
            Droite1.Pt0 = New Coordonnées(Espace.Xmini, 0, 0)
            Droite1.Pt1 = New Coordonnées(Espace.Xmaxi, 0, 0)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "AxeY" Then
            Droite1.Pt0 = New Coordonnées(0, Espace.Ymini, 0)
            Droite1.Pt1 = New Coordonnées(0, Espace.Ymaxi, 0)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "AxeZ" Then
            Droite1.Pt0 = New Coordonnées(0, 0, Espace.Zmini)
            Droite1.Pt1 = New Coordonnées(0, 0, Espace.Zmaxi)
            Droite1.Visible = True
            Voir(Droite1)
        ElseIf Type = "Plan" Then
            Plan1 = Géométrie.Item(Rep)
            Plan1.Visible = True
            Voir(Plan1)
        ElseIf Type = "Cercle" Then
            Cercle1 = Géométrie.Item(Rep)
            Cercle1.Visible = True
            Voir(Cercle1)
        ElseIf Not Point1.Visible Then
            If PointageOK(Vue, X, Y, Z) Then Voir(Point1)
        End If
        If Point1.Visible And Droite1.Visible Then
            Dim n As New Droite(0, 1)
            ' n is the segment from the point to the foot of its perpendicular on the line.
            n.Pt0 = Point1.Coor : n.Pt1 = ProjectPtDrt(Point1.Coor, Droite1)
            ' A foot closer than 1 unit counts as the point lying on the line. Then no direction
            ' exists, so the whole selection, ValidX/Y/Z included, is dropped and nothing is
            ' added.
            If DistPP(n.Pt0, n.Pt1) < 1 Then
                MsgBox(" Le point est sur la droite:" & vbCr & _
                " La perpendiculaire est indéterminée", MsgBoxStyle.Information, "ATTENTION")
                Point1 = New Point3D : Droite1 = New Droite(0, 1) : EntitésSélectionnées = New Collection
                Sauf = New Collection
                Me.Refresh()
                ValidX = False : ValidY = False : ValidZ = False
                Exit Sub
            End If
            n.Visible = True
            Géométrie.Add(n) : PetitPoucet()
            Point1 = New Point3D : Droite1 = New Droite(0, 1)
            Sauf = New Collection
            Me.Refresh()
        End If
        If Point1.Visible And Plan1.Visible Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0 = Point1.Coor : Droite1.Pt1 = ProjectPtPln(Point1.Coor, Plan1)
            ' A point on the plane projects onto itself, so the segment is laid along row 2 of
            ' Plan1.Matrice instead, 100 row-lengths each side. For example, point (5,5,0) with
            ' row (0,0,1) gives (5,5,-100) to (5,5,100).
            If DistPP(Droite1.Pt0, Droite1.Pt1) < 0.0001 Then
                Droite1.Pt0.X = Point1.X - Plan1.Matrice(2, 0) * 100
                Droite1.Pt0.Y = Point1.Y - Plan1.Matrice(2, 1) * 100
                Droite1.Pt0.Z = Point1.Z - Plan1.Matrice(2, 2) * 100
                Droite1.Pt1.X = Point1.X + Plan1.Matrice(2, 0) * 100
                Droite1.Pt1.Y = Point1.Y + Plan1.Matrice(2, 1) * 100
                Droite1.Pt1.Z = Point1.Z + Plan1.Matrice(2, 2) * 100
            End If
            Droite1.Visible = True
            Géométrie.Add(Droite1) : PetitPoucet()
            Point1 = New Point3D : Droite1 = New Droite(0, 1) : Plan1 = New Plan
            Sauf = New Collection
            Me.Refresh()
        End If
        If Point1.Visible And Cercle1.Visible Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0 = Point1.Coor : Droite1.Pt1 = ProjectPtCrcl(Point1.Coor, Cercle1)
            ' The same fallback for a point on the circle uses row 2 of Cercle1.Matrice, scaled by
            ' Rayon. A radius of 3 gives a segment 6 row-lengths long, centred on the point.
            If DistPP(Droite1.Pt0, Droite1.Pt1) < 0.0001 Then
                Droite1.Pt0.X = Point1.X - Cercle1.Matrice(2, 0) * Cercle1.Rayon
                Droite1.Pt0.Y = Point1.Y - Cercle1.Matrice(2, 1) * Cercle1.Rayon
                Droite1.Pt0.Z = Point1.Z - Cercle1.Matrice(2, 2) * Cercle1.Rayon
                Droite1.Pt1.X = Point1.X + Cercle1.Matrice(2, 0) * Cercle1.Rayon
                Droite1.Pt1.Y = Point1.Y + Cercle1.Matrice(2, 1) * Cercle1.Rayon
                Droite1.Pt1.Z = Point1.Z + Cercle1.Matrice(2, 2) * Cercle1.Rayon
            End If
            Droite1.Visible = True
            Géométrie.Add(Droite1) : PetitPoucet()
            Point1 = New Point3D : Droite1 = New Droite(0, 1) : Cercle1 = New Cercle(1, 2 * Math.PI)
            Sauf = New Collection
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' One pick builds a line through Où tangent to a circle, a Courbe MiCô or a Bézier curve. Pt1
    ''' lies one direction vector beyond Où.
    ''' </summary>
    Private Sub DroiteTangente()
        Dim Type As String = "Cercle Courbe MiCô Courbe de Bézier"
        Rep = Repère(Type, Où, Près, , Dans)
        If Type = "Cercle" Then
            Cercle1 = Géométrie.Item(Rep)
            Dim t As New ModuleGéométrie.Vecteur( _
            Cercle1.Matrice(2, 0), Cercle1.Matrice(2, 1), Cercle1.Matrice(2, 2))
            Dim p As New ModuleGéométrie.Vecteur(Cercle1.Centre.Coor, Où)
            ' The cross product of row 2 of the circle's Matrice with the centre-to-Où vector is
            ' at right angles to both, so it runs along the circle at Où when that row is the
            ' circle's axis.
            Dim v As ModuleGéométrie.Vecteur = ProdVect(t, p)
            Droite1.Pt0 = Où
            Droite1.Pt1.X = Droite1.Pt0.X + v.X
            Droite1.Pt1.Y = Droite1.Pt0.Y + v.Y
            Droite1.Pt1.Z = Droite1.Pt0.Z + v.Z
            Droite1.u0 = -100
            Droite1.u1 = 100
            Droite1.Couleur = CouleurParDéfaut
            Droite1.Style = StyleContinu
            Droite1.Visible = True
            Géométrie.Add(Droite1)
            PetitPoucet()
            Droite1 = New Droite(0, 1)
            Cercle1 = New Cercle(0, 2 * Math.PI)
            Me.Refresh()
        End If
        If Type = "Courbe MiCô" Then
            CourbeLT1 = Géométrie.Item(Rep)
            Dim i As Integer = 0
            Dim c As New Droite(0, 1)
            Dim u As Double
            ' The loop walks consecutive point pairs from index 1 and stops at the first segment
            ' whose Upoint parameter for Où lies in [0, 1], or at the last pair, i = Count − 1.
            ' The curve needs at least two points. For example, points (0,0), (10,0), (10,10) and
            ' a click at (4,0.1) stop at the first pair and give direction (10,0,0).
            Do
                i += 1 : c.Pt0 = CourbeLT1.Points.Item(i) : c.Pt1 = CourbeLT1.Points.Item(i + 1)
                u = c.Upoint(Où)
            Loop Until i = CourbeLT1.Points.Count - 1 Or (u >= 0 And u <= 1)
            Dim v As New ModuleGéométrie.Vecteur(c.Pt0, c.Pt1)
            Droite1.Pt0 = Où
            Droite1.Pt1.X = Droite1.Pt0.X + v.X
            Droite1.Pt1.Y = Droite1.Pt0.Y + v.Y
            Droite1.Pt1.Z = Droite1.Pt0.Z + v.Z
            Droite1.u0 = -100
            Droite1.u1 = 100
            Droite1.Couleur = CouleurParDéfaut
            Droite1.Style = StyleContinu
            Droite1.Visible = True
            Géométrie.Add(Droite1)
            PetitPoucet()
            Droite1 = New Droite(0, 1)
            CourbeLT1 = New CourbeLT(New Collection)
            Me.Refresh()
        End If
        If Type = "Courbe de Bézier" Then
            Bézier1 = Géométrie.Item(Rep)
            Dim i As Integer = 0
            Dim g As New Droite(0, 1)
            Dim u As Double
            ' The same search runs over Bézier1.Points and NbPoints. The tangent direction
            ' therefore comes from a segment joining two consecutive entries of Points.
            Do
                i += 1
                g.Pt0 = Bézier1.Points(i)
                g.Pt1 = Bézier1.Points(i + 1)
                u = g.Upoint(Où)
            Loop Until i = Bézier1.NbPoints - 1 Or (u >= 0 And u <= 1)
            Dim t As New ModuleGéométrie.Vecteur(g.Pt0, g.Pt1)
            Droite1.Pt0 = Où
            Droite1.Pt1.X = Droite1.Pt0.X + t.X
            Droite1.Pt1.Y = Droite1.Pt0.Y + t.Y
            Droite1.Pt1.Z = Droite1.Pt0.Z + t.Z
            Droite1.u0 = -100
            Droite1.u1 = 100
            Droite1.Couleur = CouleurParDéfaut
            Droite1.Style = StyleContinu
            Droite1.Visible = True
            Géométrie.Add(Droite1)
            PetitPoucet()
            Droite1 = New Droite(0, 1)
            Bézier1 = New Bézier(New Collection)
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Needs two plane picks. The first is only stored in Plan1 and shown; the second is
    ''' intersected with it by Int2Pln, and the resulting line is added.
    ''' </summary>
    Private Sub DroiteIntersection()
        Dim Type As String = "Plan"
        Rep = Repère(Type, Où, Près, , Dans)
        If Type = "Plan" Then
            If Plan1.Visible Then
                Voir(Géométrie.Item(Rep))
                Droite1 = Int2Pln(Plan1, Géométrie.Item(Rep))
                Géométrie.Add(Droite1)
                PetitPoucet()
                Droite1 = New Droite(0, 1) : Plan1 = New Plan
                Me.Refresh()
            Else
                Plan1 = Géométrie.Item(Rep) : Plan1.Visible = True : Voir(Plan1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a circle around a picked line as axis, from a point, in either order. Point kinds are
    ''' accepted only while no point is held, and lines only while no line is held.
    ''' </summary>
    Private Sub CercleAxePoint(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim Type As String = ""
        ' With no view, Repère is skipped and Point1 as it already stands is taken as the point.
        If Vue Is Nothing Then Type = "Point" : GoTo 1
        If Not Point1.Visible Then Type &= "Point Origine Extrémité Centre"
        If Not Droite1.Visible Then Type &= "Droite"
        Rep = Repère(Type, Où, Près, , Dans)
        If Type = "Origine" Or Type = "Extrémité" Or Type = "Centre" Then
            ' Origin, end and centre picks yield a new point at Où rather than an existing entity.
            Point1 = New Point3D(Où)
        ElseIf Type = "Point" Then
            Point1 = Géométrie.Item(Rep)
            Point1.Visible = True
        ElseIf Type = "Rien" Then
            ' When nothing was picked, PointageOK on X, Y, Z can still supply the point; setting
            ' Type to "Point" lets the shared block below show it.
            If PointageOK(Vue, X, Y, Z) Then Type = "Point"
        ElseIf Type = "Droite" Then
            Droite1 = Géométrie.Item(Rep)
            Droite1.Visible = True
            Voir(Droite1)
        End If
1:      If Type = "Point" Or Type = "Origine" Or Type = "Extrémité" Or Type = "Centre" Then
            EntitésSélectionnées = New Collection
            Voir(Point1)
            Point1.Visible = True
        End If

        If Point1.Visible And Droite1.Visible Then
            ' A point less than 1 unit from the axis is treated as on it, so the radius is asked
            ' for instead.
            If DistPD(Point1.Coor, Droite1) < 1 Then
                Dim e As New EditeurLongueur
                e.Text = "RAYON"
                e.Effacer()
                ' Rayon1 pre-fills the editor and keeps the last accepted radius for the next use.
                e.Nombre = Rayon1
                e.Aide("Cercle Axe + point (3D)")
                ' Only OK with a positive value builds the circle. Cancel or a value of zero or
                ' less drops both picks and adds nothing; the editor is disposed on both paths.
                If e.ShowDialog() = Windows.Forms.DialogResult.OK And _
                e.Nombre > 0 Then
                    Rayon1 = e.Nombre
                    Cercle1 = New Cercle(Droite1, Point1, Rayon1)
                Else
                    Point1 = New Point3D : Droite1 = New Droite(0, 1) : EntitésSélectionnées = New Collection
                    e.Dispose()
                    Exit Sub
                End If
                e.Dispose()
            Else
                ' A point off the axis passes 0 as the radius argument, unlike the near-axis case,
                ' which passes the typed radius.
                Cercle1 = New Cercle(Droite1, Point1, 0)
            End If
            Géométrie.Add(Cercle1) : PetitPoucet()
            Point1 = New Point3D : Droite1 = New Droite(0, 1) : Cercle1 = New Cercle
            Me.Refresh()
        End If
    End Sub

End Class
