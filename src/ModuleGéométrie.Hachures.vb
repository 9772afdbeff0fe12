' Provides point projections, real roots of cubic and quadratic polynomials, hatching of a closed
' contour and pairwise intersection of drawing elements. Hachure and Intersection first pass their
' elements through Monter with the drawing's Matrice, solve in X and Y, set Z to the drawing's
' Profondeur, and hand results back through Démonter or Replace with the same matrix. Hachure
' keeps a sorted list of crossing parameters along the hatch line and pairs them into segments,
' appending each to the module-level Géométrie and adding to Surf. Intersection selects a helper
' from the type names of both elements. RacineDegré3 falls back to RacineDegré2, which falls back
' to a linear solve.
Partial Module ModuleGéométrie

    ''' <summary>
    ''' Spaces the three trigonometric roots in RacineDegré3 by 2π/3.
    ''' </summary>
    Private Const Pi As Double = 3.141592653589793

#Region "Intersection"

    Function ProjectPtDrt(ByVal Pt As Coordonnées, ByVal Drt As Droite) As Coordonnées
        Dim Drt1 As Vecteur
        Drt1.X = Drt.Pt1.X - Drt.Pt0.X
        Drt1.Y = Drt.Pt1.Y - Drt.Pt0.Y
        Drt1.Z = Drt.Pt1.Z - Drt.Pt0.Z
        Dim pt1 As Vecteur
        pt1.X = Pt.X - Drt.Pt0.X
        pt1.Y = Pt.Y - Drt.Pt0.Y
        pt1.Z = Pt.Z - Drt.Pt0.Z
        ' u is the dot product of the direction and the offset from Pt0, divided by the square of
        ' Drt1.Longueur, so u is measured in units of the Pt0-to-Pt1 span. The point is then taken
        ' from Drt at parameter u.
        Dim u As Double = ProdScal(Drt1, pt1) / (Drt1.Longueur ^ 2)
        Return Drt(u)
    End Function

    Function ProjectPtPln(ByVal Pt As Coordonnées, ByVal pln As Plan) As Coordonnées
        ' The point goes through Replace with the plane's matrix and offset, loses its Z, then
        ' goes through Déplace with the same pair. ProjectPtCrcl below does the same with the
        ' circle's matrix and Vecteur.
        Dim Pt1 As Coordonnées = Replace(Pt, pln.Matrice, pln.Décalage)
        Pt1.Z = 0
        Return Déplace(Pt1, pln.Matrice, pln.Décalage)
    End Function

    Function ProjectPtCrcl(ByVal pt As Coordonnées, ByVal Crcl As Cercle) As Coordonnées
        Dim Pt1 As Coordonnées = Replace(pt, Crcl.Matrice, Crcl.Vecteur)
        Pt1.Z = 0
        Return Déplace(Pt1, Crcl.Matrice, Crcl.Vecteur)
    End Function

    Function Rac3(ByVal P3 As Double) As Double
        On Error Resume Next
        ' A negative base raised to 1/3 gives NaN in .NET, so the root is taken of the magnitude
        ' and the sign is put back afterwards: -8 gives 2 times -1, that is -2.
        Return Math.Abs(P3) ^ (1 / 3) * Math.Sign(P3)
    End Function

    Function RacineDegré3(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Collection
        ' A leading coefficient within 1e-10 of zero leaves a quadratic, so the work is passed to
        ' RacineDegré2.
        If Math.Abs(a) < 0.0000000001 Then Return RacineDegré2(b, c, d)
        RacineDegré3 = New Collection
        Dim s1, xsi, Moitié1, Tiers1 As Double
        ' Substituting x = t + Moitié1 removes the squared term, leaving t³ + Tiers1·t + xsi = 0.
        ' The 13.5 is 27/2, so the first term of xsi is 2b³/(27a³). s1 is the discriminant q²/4 +
        ' p³/27 of that reduced cubic.
        Moitié1 = -b / (3 * a)
        Tiers1 = c / a - b ^ 2 / (3 * a ^ 2)
        xsi = b ^ 3 / (a ^ 3 * (13.5)) + d / a - b * c / (3 * a ^ 2)
        s1 = xsi ^ 2 / 4 + Tiers1 ^ 3 / 27
        ' Snapping tiny values to zero lets the equality branch below catch double and triple
        ' roots that rounding would otherwise push to either side.
        If Math.Abs(Tiers1) < 0.0000000001 Then Tiers1 = 0
        If Math.Abs(s1) < 0.0000000001 Then s1 = 0
        ' Worked case x³−6x²+11x−6: Moitié1 = 2, Tiers1 = −1, xsi = 0 and s1 = −1/27, so this
        ' branch runs with Phi = 0. The cosines of π/6, 5π/6 and 3π/2, times 2·√(1/3), give t = 1,
        ' −1 and 0, hence roots 3, 1 and 2.
        If s1 < 0 Then
            Dim Phi As Double
            If Tiers1 <> 0 Then Phi = -xsi / 2 / Math.Sqrt(-Tiers1 ^ 3 / 27)
            ' Rounding can push Phi slightly past ±1, where Acos would return NaN, so it is
            ' clamped to the sign.
            If Math.Abs(Phi) > 1 Then Phi = Math.Sign(Phi)
            For k As Short = 0 To 2
                RacineDegré3.Add(2 * Math.Sqrt(-Tiers1 / 3) * Math.Cos((Math.Acos(Phi) + 2 * k * Pi) / 3) + Moitié1)
            Next
        ElseIf s1 = 0 Then
            ' The repeated root is added once, so this branch returns two values, or one for a
            ' triple root.
            If Tiers1 = 0 Then
                RacineDegré3.Add(Moitié1)
            Else
                RacineDegré3.Add(-3 * xsi / (2 * Tiers1) + Moitié1)
                RacineDegré3.Add(3 * xsi / Tiers1 + Moitié1)
            End If
        Else
            ' With a positive discriminant there is only one real root, the sum of two real cube
            ' roots. Rac3 keeps those roots real for negative arguments.
            RacineDegré3.Add(Rac3(-xsi / 2 + Math.Sqrt(s1)) + Rac3(-xsi / 2 - Math.Sqrt(s1)) + Moitié1)
        End If
    End Function

    Function RacineDegré2(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Collection
        Dim d As Double
        ' Roots are added larger-sign term first: x²−3x+2 has d = 1 and yields 2 and then 1.
        d = b ^ 2 - 4 * a * c
        RacineDegré2 = New Collection
        ' With a near zero the equation is linear and gives −c/b. If b is also near zero, the
        ' collection comes back empty.
        If Math.Abs(a) < 0.0000000001 Then
            If Math.Abs(b) > 0.0000000001 Then RacineDegré2.Add(-c / b)
            Exit Function
        End If
        If d < 0 Then Exit Function
        ' Only an exact zero discriminant gives the single repeated root. A tiny positive one
        ' gives two nearly equal roots.
        If d = 0 Then RacineDegré2.Add(-b / (2 * a))
        If d > 0 Then
            RacineDegré2.Add((-b + Math.Sqrt(d)) / (2 * a))
            RacineDegré2.Add((-b - Math.Sqrt(d)) / (2 * a))
        End If
    End Function

#Region "Hachure"

    ''' <summary>
    ''' Drt is the hatch line, and each crossing with a contour element is stored as Drt.Upoint of
    ''' the crossing point in inter, kept in ascending order. Elements whose type name matches no
    ''' Case are ignored.
    ''' </summary>
    Sub Hachure(ByVal Drt As Droite, ByVal Contour As Collection, ByVal Dess1 As Dessin, IDfigure As Long)
        Dim inter As New Collection
        For Each Elt In Contour
            Select Case Elt.GetType.ToString
                ' Nested types report their name with a '+' between module and type, which is what
                ' these strings match.
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim Drt1 As Droite = Monter(Elt, Dess1.Matrice, Nothing)
                    ' Solves Drt1.Pt0 + Pa·(Drt1 direction) = Drt.Pt0 + t·(Drt direction) in X and
                    ' Y by Cramer's rule. xB and Db are the negated direction of Drt. A zero
                    ' determinant means parallel lines and no crossing.
                    Dim xA, xB, Da, Db, Ua, Ub, Pa, a, b As Double
                    xA = Drt1.Pt1.X - Drt1.Pt0.X
                    xB = Drt.Pt0.X - Drt.Pt1.X
                    Da = Drt1.Pt1.Y - Drt1.Pt0.Y
                    Db = Drt.Pt0.Y - Drt.Pt1.Y
                    Ua = Drt.Pt0.X - Drt1.Pt0.X
                    Ub = Drt.Pt0.Y - Drt1.Pt0.Y
                    If xA * Db - xB * Da = 0 Then Continue For
                    Pa = (Ua * Db - xB * Ub) / (xA * Db - xB * Da)
                    ' Pa is checked against the contour line's own u0 and u1, so only crossings
                    ' within that range count.
                    If Pa < Drt1.u0 Or Pa > Drt1.u1 Then Continue For
                    a = Drt.Upoint(Drt1(Pa))
                    If inter.Count = 0 Then
                        inter.Add(a)
                        Continue For
                    End If
                    ' Inserts before the first larger value to keep the list ascending. A value
                    ' equal to the current largest is never inserted, so it is dropped. A value
                    ' equal to an earlier entry is kept beside it.
                    For ia As Integer = 1 To inter.Count
                        If a < inter(ia) Then
                            inter.Add(a, , ia)
                            Exit For
                        End If
                    Next
                    If a > inter(inter.Count) Then inter.Add(a)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim Crcl As Cercle = Monter(Elt, Dess1.Matrice, Nothing)
                    Dim Drt1 As New Vecteur(Drt.Pt0, Drt.Pt1)
                    Dim m, p, c, d, d2, det, a, a0 As Double
                    Dim Pt As Coordonnées
                    ' A vertical hatch line has no slope, so the circle equation is solved for Y
                    ' at the fixed X of Drt.Pt0 instead.
                    Dim Vert As Boolean = (Drt1.X = 0)
                    If Vert Then
                        c = 1
                        d = -2 * Crcl.Centre.Y
                        d2 = Crcl.Centre.Y ^ 2 + (Drt.Pt0.X - Crcl.Centre.X) ^ 2 - Crcl.Rayon ^ 2
                    Else
                        ' Substituting y = m·x + p into (x−cx)² + (y−cy)² = r² gives c·x² + d·x +
                        ' d2 = 0 with these coefficients.
                        m = Drt1.Y / Drt1.X
                        p = Drt.Pt0.Y - m * Drt.Pt0.X
                        c = 1 + m ^ 2
                        d = 2 * m * p - (2 * Crcl.Centre.X + 2 * Crcl.Centre.Y * m)
                        d2 = p ^ 2 + Crcl.Centre.X ^ 2 + Crcl.Centre.Y ^ 2 - (2 * Crcl.Centre.Y * p + Crcl.Rayon ^ 2)
                    End If
                    det = d ^ 2 - 4 * c * d2
                    If det < 0 Then Continue For
                    Pt.X = (-d + Math.Sqrt(det)) / (2 * c)
                    Pt.Y = m * Pt.X + p
                    ' In the vertical case the root found is a Y value. It is moved into Y and X
                    ' is set to the line's X. The Y from m and p, both left at zero, is
                    ' overwritten.
                    If Vert Then Pt.Y = Pt.X : Pt.X = Drt.Pt0.X
                    Pt.Z = Dess1.Profondeur
                    a = Crcl(Pt)
                    ' And binds tighter than Or, so this accepts an angle between Alpha0 and
                    ' Alpha1 whichever of the two is larger.
                    If a >= Crcl.Alpha0 And a <= Crcl.Alpha1 Or a >= Crcl.Alpha1 And a <= Crcl.Alpha0 Then
                        a = Drt.Upoint(Pt)
                        If inter.Count = 0 Then
                            inter.Add(a)
                        Else
                            For ia As Integer = 1 To inter.Count
                                If a < inter(ia) Then
                                    inter.Add(a, , ia)
                                    Exit For
                                End If
                            Next
                            If a > inter(inter.Count) Then inter.Add(a)
                        End If
                    End If
                    ' The second root is handled the same way. When det is zero it repeats the
                    ' first point, and the insertion rule keeps or drops it as described above.
                    Pt.X = (-d - Math.Sqrt(det)) / (2 * c)
                    Pt.Y = m * Pt.X + p
                    If Vert Then Pt.Y = Pt.X : Pt.X = Drt.Pt0.X
                    Pt.Z = Dess1.Profondeur
                    a = Crcl(Pt)
                    If a >= Crcl.Alpha0 And a <= Crcl.Alpha1 Or a >= Crcl.Alpha1 And a <= Crcl.Alpha0 Then
                        a = Drt.Upoint(Pt)
                        If inter.Count = 0 Then
                            inter.Add(a)
                        Else
                            For ia As Integer = 1 To inter.Count
                                If a < inter(ia) Then
                                    inter.Add(a, , ia)
                                    Exit For
                                End If
                            Next
                            If a > inter(inter.Count) Then inter.Add(a)
                        End If
                    End If
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim Courbe As CourbeLT = Monter(Elt, Dess1.Matrice, Nothing)
                    Dim Drt1 As New Droite(0, 1)
                    ' Points is read 1-based, each pair of consecutive points forming one segment.
                    For iLT As Integer = 1 To Courbe.Points.Count - 1
                        Drt1.Pt0 = Courbe.Points(iLT)
                        Drt1.Pt1 = Courbe.Points(iLT + 1)
                        Dim xA, xB, Da, Db, Ua, Ub, Pa, a As Double
                        xA = Drt1.Pt1.X - Drt1.Pt0.X
                        xB = Drt.Pt0.X - Drt.Pt1.X
                        Da = Drt1.Pt1.Y - Drt1.Pt0.Y
                        Db = Drt.Pt0.Y - Drt.Pt1.Y
                        Ua = Drt.Pt0.X - Drt1.Pt0.X
                        Ub = Drt.Pt0.Y - Drt1.Pt0.Y
                        If xA * Db - xB * Da = 0 Then
                            Continue For
                        End If
                        Pa = (Ua * Db - xB * Ub) / (xA * Db - xB * Da)
                        ' The lower bound is exclusive, so a vertex shared by two consecutive
                        ' segments is counted once, as the end of the earlier one.
                        If Pa <= 0 Or Pa > 1 Then Continue For
                        a = Drt.Upoint(Drt1(Pa))
                        If inter.Count = 0 Then
                            inter.Add(a)
                            Continue For
                        End If
                        For ia As Integer = 1 To inter.Count
                            If a < inter(ia) Then
                                inter.Add(a, , ia)
                                Exit For
                            End If
                        Next
                        If a > inter(inter.Count) Then inter.Add(a)
                    Next

                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim bez1 As Bézier = Monter(Elt, Dess1.Matrice, Nothing)
                    Dim Drt1 As New Vecteur(Drt.Pt0, Drt.Pt1)
                    Dim Dr2 As New Vecteur(0, 0, 1)
                    ' I2 is ProdVect of the hatch direction and the Z unit vector. The plane built
                    ' from Drt.Pt0 and I2 is crossed by each chord between successive bez1 points
                    ' via Uplan.
                    Dim I2 As Vecteur = ProdVect(Drt1, Dr2)
                    Dim Pln As New Plan(Drt.Pt0, I2)
                    Dim Drt2 As New Droite(0, 1)
                    For i As Integer = 1 To bez1.NbPoints - 1
                        Drt2.Pt0 = bez1(i)
                        Drt2.Pt1 = bez1(i + 1)
                        Dim a1 As Double = Drt2.Uplan(Pln)
                        ' Same half-open (0, 1] range as the polyline, so shared chord ends are
                        ' counted once.
                        If a1 > 0 And a1 <= 1 Then
                            Dim a As Double = Drt.Upoint(Drt2(a1))
                            If inter.Count = 0 Then
                                inter.Add(a)
                            Else
                                For ia As Integer = 1 To inter.Count
                                    If a < inter(ia) Then
                                        inter.Add(a, , ia)
                                        Exit For
                                    End If
                                Next
                                If a > inter(inter.Count) Then inter.Add(a)
                            End If
                        End If
                    Next
            End Select
        Next
        ' Sorted crossings alternate entering and leaving the contour, so entries 1–2, 3–4 and so
        ' on become hatch segments. With an odd count the last crossing is unpaired and skipped.
        ' For example [0.2, 0.5, 0.7] gives only the 0.2–0.5 segment.
        For i1 As Integer = 1 To inter.Count Step 2
            If i1 + 1 > inter.Count Then
                Continue For
            End If
            Dim Dr3 As Droite = Démonter(New Droite(0, 1) With {.Pt0 = Drt(CDbl(inter(i1))), .Pt1 = Drt(CDbl(inter(i1 + 1))), .Visible = True}, Dess1.Matrice, Nothing)
            Dr3.Lien = IDfigure
            Géométrie.Add(Dr3)
            ' Each segment adds length × EcartementHachures, divided by the drawing's EchDessin,
            ' to the running Surf total.
            Surf += (Dr3.Longueur * EcartementHachures) / Dess1.EchDessin
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Both elements and the hint point Où are brought into the drawing frame first. Mixed pairs
    ''' call the same helper in either order, with arguments swapped. Z is forced to Profondeur
    ''' before the result goes back through Replace.
    ''' </summary>
    Function Intersection(ByVal Elément1 As Object, ByVal Elément2 As Object, ByVal Dess1 As Dessin, ByVal Où As Coordonnées) As Coordonnées
        Elément1 = Monter(Elément1, Dess1.Matrice, Nothing)
        Elément2 = Monter(Elément2, Dess1.Matrice, Nothing)
        Où = Déplace(Où, Dess1.Matrice, Nothing)
        Select Case Elément1.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Droite"
                Dim Drt1 As Droite = Elément1
                Select Case Elément2.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Drt2 As Droite = Elément2
                        Intersection = Intersect2droites(Drt1, Drt2, Où)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim Crcl As Cercle = Elément2
                        Intersection = IntersectDroiteCercle(Drt1, Crcl, Où)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim Crbe As CourbeLT = Elément2
                        Intersection = IntersectDroiteCourbeLT(Drt1, Crbe, Où)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim Bez As Bézier = Elément2
                        Intersection = IntersectDroiteBézier(Drt1, Bez, Où)
                End Select
            Case "Vallevo.ModuleGéométrie+Cercle"
                Dim Crcl1 As Cercle = Elément1
                Select Case Elément2.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Drt2 As Droite = Elément2
                        Intersection = IntersectDroiteCercle(Drt2, Crcl1, Où)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim Crcl2 As Cercle = Elément2
                        Intersection = Intersect2Cercles(Crcl1, Crcl2, Où)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim Crbe As CourbeLT = Elément2
                        Intersection = IntersectCercleCourbeLT(Crcl1, Crbe, Où)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim Bez As Bézier = Elément2
                        Intersection = IntersectCercleBézier(Crcl1, Bez, Où)
                End Select
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                Dim Crbe1 As CourbeLT = Elément1
                Select Case Elément2.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Drt2 As Droite = Elément2
                        Intersection = IntersectDroiteCourbeLT(Drt2, Crbe1, Où)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim Crcl2 As Cercle = Elément2
                        Intersection = IntersectCercleCourbeLT(Crcl2, Crbe1, Où)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim Crbe2 As CourbeLT = Elément2
                        Intersection = Intersect2CourbeLT(Crbe1, Crbe2, Où)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim Bez As Bézier = Elément2
                        Intersection = IntersectCourbeLTBézier(Crbe1, Bez, Où)
                End Select
            Case "Vallevo.ModuleGéométrie+Bézier"
                Dim bez1 As Bézier = Elément1
                Select Case Elément2.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Drt2 As Droite = Elément2
                        Intersection = IntersectDroiteBézier(Drt2, bez1, Où)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim Crcl2 As Cercle = Elément2
                        Intersection = IntersectCercleBézier(Crcl2, bez1, Où)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim Crbe2 As CourbeLT = Elément2
                        Intersection = IntersectCourbeLTBézier(Crbe2, bez1, Où)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim bez2 As Bézier = Elément2
                End Select
        End Select
        Intersection.Z = Dess1.Profondeur
        Return Replace(Intersection, Dess1.Matrice, Nothing)
    End Function

    Function Intersect2droites(ByVal Drt1 As Droite, ByVal Drt2 As Droite, ByVal Où As Coordonnées) As Coordonnées
        Dim Pt As Coordonnées
        Dim xA As Double = Drt1.Pt1.X - Drt1.Pt0.X
        Dim xB As Double = Drt2.Pt0.X - Drt2.Pt1.X
        Dim Da As Double = Drt1.Pt1.Y - Drt1.Pt0.Y
        Dim Db As Double = Drt2.Pt0.Y - Drt2.Pt1.Y
        Dim Ua As Double = Drt2.Pt0.X - Drt1.Pt0.X
        Dim Ub As Double = Drt2.Pt0.Y - Drt1.Pt0.Y
        ' Parallel lines have a zero determinant, and the hint point Où is returned unchanged.
        If xA * Db - xB * Da = 0 Then Return Où
        ' Pa is not bounded, so the crossing may lie beyond either segment. Example: Drt1
        ' (0,0)–(2,0) and Drt2 (1,−1)–(1,1) give a determinant of −4, Pa = 0.5 and the point
        ' (1,0), with Z taken from Drt1.Pt0.
        Dim Pa As Double = (Ua * Db - xB * Ub) / (xA * Db - xB * Da)
        Pt.X = Pa * (Drt1.Pt1.X - Drt1.Pt0.X) + Drt1.Pt0.X
        Pt.Y = Pa * (Drt1.Pt1.Y - Drt1.Pt0.Y) + Drt1.Pt0.Y
        Pt.Z = Drt1.Pt0.Z
        Return Pt
    End Function

    Function IntersectionDroites2D(ByVal Drt1 As Droite, ByVal Drt2 As Droite) As Coordonnées
        Dim Pt As New Coordonnées
        Dim Pt3 As Coordonnées
        Dim x1 As Double = Drt1.Pt1.X - Drt1.Pt0.X
        Dim x2 As Double = Drt2.Pt0.X - Drt2.Pt1.X
        Dim y1 As Double = Drt1.Pt1.Y - Drt1.Pt0.Y
        Dim y2 As Double = Drt2.Pt0.Y - Drt2.Pt1.Y
        Dim u1 As Double = Drt2.Pt0.X - Drt1.Pt0.X
        Dim u2 As Double = Drt2.Pt0.Y - Drt1.Pt0.Y
        ' Same Cramer solve as Intersect2droites. For parallel lines the GoTo skips the
        ' assignment, so Pt3 is returned as declared, without a computed point.
        If x1 * y2 - x2 * y1 = 0 Then GoTo suivi
        Dim u3 As Double = (u1 * y2 - x2 * u2) / (x1 * y2 - x2 * y1)
        Pt.X = u3 * (Drt1.Pt1.X - Drt1.Pt0.X) + Drt1.Pt0.X
        Pt.Y = u3 * (Drt1.Pt1.Y - Drt1.Pt0.Y) + Drt1.Pt0.Y
        Pt.Z = Drt1.Pt0.Z
        Pt3 = New Coordonnées(Pt.X, Pt.Y, Pt.Z)
suivi:
        Return Pt3
    End Function
#End Region

End Module
