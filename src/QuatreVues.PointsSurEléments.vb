' Builds new geometry from objects picked in the four-view window: curves where a plane cuts a
' surface, points on a plane, surface or element, projections onto an element, and lines through
' two points. Each routine runs once per pick. Repère finds the object near the cursor, and the
' routine then reads Choix as the kind of object that was found. The routine keeps each operand in
' a form-level field marked Visible. Once it holds the operands it needs, it builds the result,
' adds it to Géométrie, calls PetitPoucet and Refresh, and releases the held fields. The Visible
' flags on these shared fields carry a selection from one call to the next.
Imports System.Math
Imports ModuleGlobal
Imports ModuleGéométrie
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ' Identificateur d'un repère
    ' Point repéré
    ' Liste des objets repérés ne devant pas être pris en compte
    ' Liste des objets pouvant être repérés (toutes faces visibles ou cachées)
    ' Précision du repérage (pour les surfaces), dans l'écran à l'échelle 1 (1 mm en gros)

    ' Calcule les courbes d'intersection de deux objets de l'espace
    Private Sub CourbesIntersection()

        Dim Choix As String = ""
        Dim Intersections As New Collection
        Dim Co As CourbeLT

        ' Choix offers only the kinds not yet held, so a plane or surface already picked is not
        ' offered again.
        If Not Plan1.Visible Then Choix &= "Plan "
        If Not Surface1.Visible Then Choix &= "Surface MiCô"
        If Not SurfaceBézier1.Visible Then Choix &= "Surface Bézier"

        Rep = Repère(Choix, Où, Près, Nothing, Dans)

        ' Repère has replaced Choix with the kind it found, so only that kind's field is filled
        ' and shown.
        Select Case Choix
            Case "Plan"
                Plan1 = Géométrie.Item(Rep)
                Plan1.Visible = True
                Call Voir(Plan1)
            Case "Surface MiCô"
                Surface1 = Géométrie(Rep)
                Surface1.Visible = True
                Call Voir(Surface1)
            Case "Surface Bézier"
                SurfaceBézier1 = Géométrie(Rep)
                SurfaceBézier1.Visible = True
                Call Voir(SurfaceBézier1)
        End Select

        ' Curves are computed only when a plane is held together with at least one surface. With a
        ' plane alone, the routine waits for the next pick.
        If Plan1.Visible Then
            If Surface1.Visible Then
                ' If both surfaces are held, the Bézier curves below are added to these.
                Intersections = IntSurfPln(Surface1, Plan1)
            End If
            If SurfaceBézier1.Visible Then
                For Each Co In IntSurfPln(SurfaceBézier1, Plan1)
                    Intersections.Add(Co)
                Next
            End If
            If Surface1.Visible Or SurfaceBézier1.Visible Then
                ' Each intersection curve is stored as its own element of Géométrie.
                For Each Co In Intersections
                    Géométrie.Add(Co)
                Next
                Call PetitPoucet()
                Call Refresh()
                ' Releasing the operands ends the operation, so the next pick is not added to this
                ' one.
                Surface1 = Nothing
                SurfaceBézier1 = Nothing
                Plan1 = Nothing
            End If
        End If

    End Sub

    ' Calcule le point d'intersection d'un plan visible avec une droite rasante passant par le curseur de souris
    Private Sub PointSurPlan()

        Dim Choix As String

        ' On the first call a plane is picked. On the next call, with the plane held, it is
        ' intersected with DClick, the line through the cursor.
        If Plan1.Visible Then
            Point1 = New Point3D(IntDrtPln(DClick, Plan1))
            Point1.Couleur = CouleurParDéfaut
            Point1.Visible = True
            Géométrie.Add(Point1)
            Call PetitPoucet()
            Call Refresh()
            Point1 = Nothing
            Plan1 = Nothing
        Else
            Choix = "Plan"
            Rep = Repère(Choix, Où, Près, Nothing, Dans)
            ' Choix is tested again because Repère rewrites it with what it found. Only a plane is
            ' kept.
            If Choix = "Plan" Then
                Plan1 = Géométrie.Item(Rep)
                Plan1.Visible = True
                Call Voir(Plan1)
            End If
        End If

    End Sub

    ' Définit un point 3D repéré à la position du curseur de souris, totalement repéré (comme p. ex. l'élément 2 de l'élément 1)
    Private Sub PointSurSurface()

        ' Either surface kind may be picked. Où, as left by Repère, becomes the new point.
        Dim Choix As String = "Surface MiCô Surface Bézier"

        Rep = Repère(Choix, Où, Près, Nothing, Dans)

        If Choix = "Surface Bézier" Or Choix = "Surface MiCô" Then
            Point1 = New Point3D(Où)
            Géométrie.Add(Point1)
            Call PetitPoucet()
            Call Refresh()
            Point1 = Nothing
        End If


    End Sub

    ' Définit un point 3D à la position du curseur de souris, totalement repéré (comme p. ex. l'élément 2 de l'élément 1)
    Private Sub SurElément()

        Dim Choix As String
        Dim u, v As Double

        Choix = "Droite Cercle Courbe MiCô Courbe de Bézier Surface MiCô Surface Bézier"

        Rep = Repère(Choix, Où, Près, Nothing, Dans)
        ' When nothing lies near the cursor, Choix comes back as Rien and no point is made.
        If Choix = "Rien" Then Exit Sub

        ' Point1 starts at the picked spot. Without Shift it is stored as it is. With Shift, it is
        ' refined through one of the editors below.
        Point1 = New Point3D(Où)
        ' Appel des éditeurs
        Dim Dvr As New EditeurValeur
        Dim Dan As New EditeurAngle
        Dim Dlg As New EditeurLongueur

        ' The Finally disposes of all three editors, even when a cancelled dialog leaves through
        ' Exit Sub.
        Try
        If Shift Then
            ' Shift is cleared, so it must be set again before another pick opens the editors.
            Shift = False
            Call Voir(Point1)
            Select Case Choix
                Case "Droite"
                    Droite1 = Géométrie.Item(Rep)
                    Dim L As Double
                    ' The distance is edited from whichever end of the line is nearer to the
                    ' picked spot. The editor is pre-filled with the current distance to that end.
                    If DistPP(Point1.Coor, Droite1.Origine.Coor) < DistPP(Point1.Coor, Droite1.Extrémité.Coor) Then
                        Dlg.Text = "DISTANCE"
                        Dlg.Nombre = DistPP(Point1.Coor, Droite1.Origine.Coor)
                        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                            L = Dlg.Nombre
                            ' The point moves along the line by the fraction L / Longueur from the
                            ' origin. For origin (0, 0, 0), end (10, 0, 0) and L = 3, Point1
                            ' becomes (3, 0, 0).
                            Point1.X = Droite1.Origine.X + (Droite1.Extrémité.X - Droite1.Origine.X) * L / Droite1.Longueur
                            Point1.Y = Droite1.Origine.Y + (Droite1.Extrémité.Y - Droite1.Origine.Y) * L / Droite1.Longueur
                            Point1.Z = Droite1.Origine.Z + (Droite1.Extrémité.Z - Droite1.Origine.Z) * L / Droite1.Longueur
                        Else
                            ' Cancelling clears the selection, redraws and adds nothing. Every
                            ' case below ends the same way on cancel.
                            EntitésSélectionnées = New Collection
                            Me.Refresh()
                            Exit Sub
                        End If
                    Else
                        Dlg.Text = "DISTANCE"
                        Dlg.Nombre = DistPP(Point1.Coor, Droite1.Extrémité.Coor)
                        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                            L = Dlg.Nombre
                            ' This is measured back from the end toward the origin. With the same
                            ' line and L = 3, Point1 becomes (7, 0, 0).
                            Point1.X = Droite1.Extrémité.X + (Droite1.Origine.X - Droite1.Extrémité.X) * L / Droite1.Longueur
                            Point1.Y = Droite1.Extrémité.Y + (Droite1.Origine.Y - Droite1.Extrémité.Y) * L / Droite1.Longueur
                            Point1.Z = Droite1.Extrémité.Z + (Droite1.Origine.Z - Droite1.Extrémité.Z) * L / Droite1.Longueur
                        Else
                            EntitésSélectionnées = New Collection
                            Me.Refresh()
                            Exit Sub
                        End If

                    End If
                Case "Cercle"
                    Cercle1 = Géométrie.Item(Rep)
                    Dan.Text = "ANGLE"
                    ' The editor is pre-filled with Cercle1 evaluated at Où. The confirmed angle
                    ' goes to PointAlpha, which places the point on the circle.
                    Dan.Nombre = Cercle1(Où)
                    If Dan.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Point1.Coor = Cercle1.PointAlpha(Dan.Nombre)
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Exit Sub
                    End If
                Case "Courbe MiCô"
                    CourbeLT1 = Géométrie.Item(Rep)
                    Dvr.Text = "Paramètre U"
                    ' Upoint gives the parameter of the picked spot as the default value. An entry
                    ' outside 0..1 is clamped, so 1.4 becomes 1 and -0.2 becomes 0.
                    Dvr.Nombre = CourbeLT1.Upoint(Point1.Coor)
                    If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                        u = Dvr.Nombre
                        If u < 0 Then u = 0
                        If u > 1 Then u = 1
                        Point1 = New Point3D(CourbeLT1.PointU(u))
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Exit Sub
                    End If
                Case "Courbe de Bézier"
                    Bézier1 = Géométrie.Item(Rep)
                    Dvr.Text = "Paramètre U"
                    ' This is the same flow as the MiCô curve, using the Bézier curve's own Upoint
                    ' and PointU.
                    Dvr.Nombre = Bézier1.Upoint(Point1.Coor)
                    If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                        u = Dvr.Nombre
                        If u < 0 Then u = 0
                        If u > 1 Then u = 1
                        Point1 = New Point3D(Bézier1.PointU(u))
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Exit Sub
                    End If
                Case "Surface MiCô"
                    Dim UV As Collection
                    Surface1 = Géométrie.Item(Rep)
                    ' UVPoint returns u at index 1 and v at index 2, which pre-fill two successive
                    ' editors. The point is rebuilt only after both are confirmed, and cancelling
                    ' either one adds nothing.
                    UV = Surface1.UVPoint(Point1.Coor)
                    Dvr.Text = "Paramètre U"
                    Dvr.Nombre = UV.Item(1)
                    If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                        u = Dvr.Nombre
                        Dvr.Text = "Paramètre V"
                        Dvr.Nombre = UV.Item(2)
                        If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                            v = Dvr.Nombre
                        Else
                            EntitésSélectionnées = New Collection
                            Me.Refresh()
                            Exit Sub
                        End If
                        Point1 = New Point3D(Surface1.PointUV(u, v))
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Exit Sub
                    End If
                Case "Surface Bézier"
                    Dim UV As Collection
                    SurfaceBézier1 = Géométrie.Item(Rep)
                    ' This uses the same u-then-v entry as the MiCô surface.
                    UV = SurfaceBézier1.UVPoint(Point1.Coor)
                    Dvr.Text = "Paramètre U"
                    Dvr.Nombre = UV.Item(1)
                    If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                        u = Dvr.Nombre
                        Dvr.Text = "Paramètre V"
                        Dvr.Nombre = UV.Item(2)
                        If Dvr.ShowDialog = Windows.Forms.DialogResult.OK Then
                            v = Dvr.Nombre
                        Else
                            EntitésSélectionnées = New Collection
                            Me.Refresh()
                            Exit Sub
                        End If
                        Point1 = New Point3D(SurfaceBézier1.PointUV(u, v))
                    Else
                        EntitésSélectionnées = New Collection
                        Me.Refresh()
                        Exit Sub
                    End If
            End Select
        End If

        Finally
        Dvr.Dispose()
        Dan.Dispose()
        Dlg.Dispose()
        End Try

        ' This is reached without Shift, or after every dialog was confirmed.
        Géométrie.Add(Point1)
        Call PetitPoucet()
        Call Refresh()
        Point1 = Nothing

    End Sub


    ' Projette un point noté à la position du curseur de souris, sur un élément repéré (droite, courbe JaltaRio, etc.)
    Private Sub ProjectionElément()

        ' Choix asks for the point first and for a target second, offering each only while it is
        ' not yet held.
        Dim Choix As String = ""

        If Not Point1.Visible Then Choix = "Point"

        If Not Droite1.Visible And Not Cercle1.Visible And Not CourbeLT1.Visible And _
            Not Bézier1.Visible And Not Surface1.Visible And Not SurfaceBézier1.Visible _
            And Not Plan1.Visible Then Choix &= "Droite Cercle Courbe MiCô Courbe de Bézier Surface MiCô Surface Bézier Plan"

        ' Whatever kind Repère reports is stored in its own field and shown, so a later call can
        ' find it through its Visible flag.
        Rep = Repère(Choix, Où, Près, Nothing, Dans)

        Select Case Choix
            Case "Point"
                Point1 = Géométrie.Item(Rep)
                Point1.Visible = True
                Call Voir(Point1)
            Case "Droite"
                Droite1 = Géométrie.Item(Rep)
                Droite1.Visible = True
                Call Voir(Droite1)
            Case "Cercle"
                Cercle1 = Géométrie.Item(Rep)
                Cercle1.Visible = True
                Call Voir(Cercle1)
            Case "Courbe MiCô"
                CourbeLT1 = Géométrie.Item(Rep)
                CourbeLT1.Visible = True
                Call Voir(CourbeLT1)
            Case "Courbe de Bézier"
                Bézier1 = Géométrie.Item(Rep)
                Bézier1.Visible = True
                Call Voir(Bézier1)
            Case "Surface MiCô"
                Surface1 = Géométrie.Item(Rep)
                Surface1.Visible = True
                Call Voir(Surface1)
            Case "Surface Bézier"
                SurfaceBézier1 = Géométrie.Item(Rep)
                SurfaceBézier1.Visible = True
                Call Voir(SurfaceBézier1)
            Case "Plan"
                Plan1 = Géométrie.Item(Rep)
                Plan1.Visible = True
                Call Voir(Plan1)
        End Select

        ' Nothing is built until the point is held. After that, the target that is held decides
        ' which projection runs.
        If Point1.Visible Then
            If Droite1.Visible Then
                ' ProjectPtDrt gives the coordinates of the projection onto the line, and a new
                ' point is made from them.
                Point2 = New Point3D(ProjectPtDrt(Point1.Coor, Droite1))
                Géométrie.Add(Point2)
                Call PetitPoucet()
                Call Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Droite1 = Nothing
            End If
            If Cercle1.Visible Then
                ' The circle projection goes through the angle: AlphaPoint gives the angle of
                ' Point1, and PointAlpha turns it back into the point on the circle.
                Point2 = New Point3D(Cercle1.PointAlpha(Cercle1.AlphaPoint(Point1.Coor)))
                Géométrie.Add(Point2)
                Call PetitPoucet()
                Call Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Cercle1 = Nothing
            End If
            If CourbeLT1.Visible Then
                ' The MiCô curve computes the projected point directly through ProjPoint.
                Point2 = New Point3D(CourbeLT1.ProjPoint(Point1.Coor))
                Géométrie.Add(Point2)
                Call PetitPoucet()
                Call Refresh()
                Point1 = Nothing
                Point2 = Nothing
                CourbeLT1 = Nothing
            End If
            If Bézier1.Visible Then
                ' This is the same round trip as the circle, through the parameter u: Upoint finds
                ' it for Point1, and PointU evaluates the curve there.
                Point2 = New Point3D(Bézier1.PointU(Bézier1.Upoint(Point1.Coor)))
                Géométrie.Add(Point2)
                Call PetitPoucet()
                Call Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Bézier1 = Nothing
            End If
            If Surface1.Visible Then
                MsgBox("Cette fonction ne marche pas encore", MsgBoxStyle.Information, "Projection sur une surface")
                Call Refresh()
                Surface1 = Nothing
            End If
            If SurfaceBézier1.Visible Then
                MsgBox("Cette fonction ne marche pas encore", MsgBoxStyle.Information, "Projection sur une surface")
                Call Refresh()
                SurfaceBézier1 = Nothing
            End If
            If Plan1.Visible Then
                ' ProjectPtPln gives the coordinates of the projection onto the plane. Point1 and
                ' the plane are then released.
                Point2 = New Point3D(ProjectPtPln(Point1.Coor, Plan1))
                Géométrie.Add(Point2)
                Call PetitPoucet()
                Call Refresh()
                Point1 = Nothing
                Point2 = Nothing
                Plan1 = Nothing
            End If
        End If

    End Sub

    ' Crée ou complète une droite par 2 points sélectionnés (observés). Le 1er point se sélectionne comme un point sur élément (2 D).
    Private Sub Droite2Points(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)

        ' Nothing happens unless PointageOK accepts the pointing. Point1 is then read as the
        ' pointed location.
        If PointageOK(Vue, X, Y, Z) Then
            If Droite1.Visible Then
                ' On the second point, the held line is completed with its other end.
                Droite1.Pt1 = Point1.Coor
                ' A zero length means the two points coincide. The user is warned and the line is
                ' not stored.
                If Droite1.Longueur = 0 Then
                    MsgBox("Points confondus", MsgBoxStyle.Information, "ATTENTION")
                Else
                    Géométrie.Add(Droite1)
                    Call PetitPoucet()
                End If
                ' Whether or not the line was stored, Sauf is emptied and Droite1 is replaced by a
                ' new Droite(0.0#, 1.0#).
                Sauf = New Collection
                Droite1 = New Droite(0.0#, 1.0#)
                Call Refresh()
            Else
                ' On the first point, the selection is cleared, the point is shown and Droite1 is
                ' marked Visible, so the next accepted pointing takes the other branch.
                EntitésSélectionnées = New Collection
                Call Voir(Point1)
                Droite1.Pt0 = Point1.Coor
                Droite1.Visible = True
            End If
        End If

    End Sub

End Class
