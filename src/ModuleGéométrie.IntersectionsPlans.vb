' Finds the curve element nearest to the click point DClick, and intersects planes with lines,
' circles, sampled curves, gridded surfaces and Bézier polylines. A plane is read as a·x + b·y +
' c·z = D with normal (a, b, c). IntDrtPln, Int3Pl and Déterminant are the base tools: Int2Pln
' solves a three-plane system through Int3Pl, and IntCrcPln and PerpendiculaireCommune build on
' Int2Pln and IntDrtPln. The routines share module state: the picking subs read DClick and write
' IdEdit and TypEdit, and IntSurfPln builds its polylines in the module-level CourbeLt1.
' Degenerate cases are shown by hiding the result through its Visible flag, or in IntDrtPln by a
' far sentinel point.
Partial Module ModuleGéométrie
#Region "Repère"
    '_______________________________________________________________________________
    Public Sub RepèreDansCourbeLt(ByVal CLT As CourbeLT)
        ' The search starts with a radius of one million, so if every candidate is farther,
        ' TypEdit and IdEdit keep their previous values; the strict < keeps the first of equally
        ' close candidates.
        Dim DistItem As Double = 1000000.0#
        Dim Dist As Double
        Dim Crd As New Coordonnées

        'Milieu des points
        For i = 1 To CLT.Lieu.Count - 1
            Crd.X = CLT.Lieu.Item(i).X + CLT.Tangentes0(i).X / 2
            Crd.Y = CLT.Lieu.Item(i).Y + CLT.Tangentes0(i).Y / 2
            Crd.Z = CLT.Lieu.Item(i).Z + CLT.Tangentes0(i).Z / 2
            Dist = DistPD(Crd, DClick)
            If Dist < DistItem Then
                DistItem = Dist
                TypEdit = 0
                IdEdit = i
            End If

            Crd.X = CLT.Lieu.Item(i + 1).X - CLT.Tangentes1(i).X / 2
            Crd.Y = CLT.Lieu.Item(i + 1).Y - CLT.Tangentes1(i).Y / 2
            Crd.Z = CLT.Lieu.Item(i + 1).Z - CLT.Tangentes1(i).Z / 2
            Dist = DistPD(Crd, DClick)
            If Dist < DistItem Then
                DistItem = Dist
                TypEdit = 1
                IdEdit = i
            End If
        Next

        'Points
        For i = 1 To CLT.Lieu.Count
            ' Points are tested last and win only when strictly closer than every handle; they set
            ' TypEdit 2, and IdEdit is the point's own index, which runs up to Count.
            Dim Pt As Coordonnées = CLT.Lieu.Item(i)
            Dist = DistPD(Pt, DClick)
            If Dist < DistItem Then
                DistItem = Dist
                TypEdit = 2
                IdEdit = i
            End If
        Next
    End Sub
    '______________________________________________________________________________
    Public Sub RepèreDansBézier(ByVal Bzr As Bézier)
        ' Only IdEdit is set, to the index of the nearest net point; TypEdit is left as it was.
        Dim DistItem As Double = 1000000.0#
        Dim Dist As Double

        For i = 1 To Bzr.Réseau.Count
            Dim Pt As Coordonnées = Bzr.Réseau.Item(i)
            Dist = DistPD(Pt, DClick)
            If Dist < DistItem Then
                DistItem = Dist
                IdEdit = i
            End If
        Next
    End Sub
#End Region
#Region "Intersection"
    '____________________________________________________________________________________________________
    ':Factoriel d'un nombre 
    Public Function Fact(ByVal Nbr As Integer) As Double
        Dim i As Integer

        ' Nbr of 1 or below leaves the loop empty and returns 1; the Double result holds values
        ' beyond Integer, e.g. Fact(13) = 6 227 020 800, and Fact(4) = 2·3·4 = 24.
        Fact = 1
        For i = 2 To Nbr
            Fact *= i
        Next
    End Function
    '____________________________________________________________________________________________________
    ':Coordonnées du point d'intersection de la droite avec un plan
    Public Function IntDrtPln(ByVal Drt As Droite, ByVal Pln As Plan) As Coordonnées
        Dim u As Double     'Abscisse de la droite au point d'intersection
        Dim V As New Vecteur(Drt.Pt0.X, Drt.Pt0.Y, Drt.Pt0.Z)
        Dim W As New Vecteur(Drt.Pt0, Drt.Pt1)
        Dim N As New Vecteur(Pln.a, Pln.b, Pln.c)

        ' The plane is N·P = D and the line is P0 + u·W, so u = (D − N·P0)/(N·W); when N·W is
        ' exactly zero the line is parallel to the plane and each coordinate is set to 1e8 as a
        ' far sentinel.
        If ProdScal(N, W) = 0.0# Then
            IntDrtPln.X = 100000000.0#
            IntDrtPln.Y = 100000000.0#
            IntDrtPln.Z = 100000000.0#
        Else
            ' u is not limited to 0..1, so the whole line is intersected. E.g. plane z = 5 (N =
            ' (0,0,1), D = 5) with Pt0 = (0,0,0) and Pt1 = (0,0,2): N·V = 0, N·W = 2, u = 2.5,
            ' point (0,0,5).
            u = (Pln.D - ProdScal(N, V)) / ProdScal(N, W)
            IntDrtPln.X = Drt.Pt0.X + u * (Drt.Pt1.X - Drt.Pt0.X)
            IntDrtPln.Y = Drt.Pt0.Y + u * (Drt.Pt1.Y - Drt.Pt0.Y)
            IntDrtPln.Z = Drt.Pt0.Z + u * (Drt.Pt1.Z - Drt.Pt0.Z)
        End If
    End Function
    '______________________________________________________________________________________________________
    ':Intersection d'un cercle avec un plan
    Public Sub IntCrcPln(ByVal Crc As Cercle, ByVal Pln As Plan, ByRef Pt1 As Point3D, ByRef Pt2 As Point3D)
        '<Crc> Cercle au pfa
        Dim A As Double                         'Pente de l'intersection 
        Dim B As Double
        Dim C As Double
        Dim D As Double
        Dim a2 As Double
        Dim b2 As Double
        Dim c2 As Double                        'Coefficients de la relation
        ' Drt is the line shared by the circle's plane and Pln; because it lies in the circle's
        ' plane, its meeting points with the sphere of the circle's centre and radius are the
        ' circle's intersection points.
        Dim Drt As Droite = Int2Pln(Crc.Plan, Pln)
        Dim Δ As Double                         'Discriminant : b²/4-ac

        ' When the two planes are parallel, Pt1 and Pt2 are hidden and keep their coordinates.
        If (Drt.Visible) Then
            'Droite verticale
            If Drt.Pt0.X = Drt.Pt1.X Then
                ' Each branch writes the line with one free coordinate t and turns |P − Centre|² =
                ' Rayon² into a2·t² + b2·t + c2 = 0: t = Z for a line parallel to Z, t = Y with Z
                ' = A·Y + B when X is fixed, otherwise t = X with Y = A·X + B and Z = C·X + D.
                If Drt.Pt0.Y = Drt.Pt1.Y Then
                    'Droite normale au pfa
                    a2 = 1
                    b2 = -2 * Crc.Centre.Z
                    c2 = Crc.Centre.Z ^ 2 + (Drt.Pt0.X - Crc.Centre.X) ^ 2 + (Drt.Pt0.Y - Crc.Centre.Y) ^ 2 - Crc.Rayon ^ 2
                Else
                    'Droite de profil
                    A = (Drt.Pt0.Z - Drt.Pt1.Z) / (Drt.Pt0.Y - Drt.Pt1.Y)
                    B = Drt.Pt0.Z - A * Drt.Pt0.Y
                    a2 = 1 + A ^ 2
                    b2 = 2 * A * B - 2 * (Crc.Centre.Y + Crc.Centre.Z * A)
                    c2 = (Drt.Pt0.X - Crc.Centre.X) ^ 2 + Crc.Centre.Y ^ 2 + B ^ 2 + Crc.Centre.Z ^ 2 - (2 * Crc.Centre.Z * B + Crc.Rayon ^ 2)
                End If
            Else
                'Droite méridienne
                A = (Drt.Pt0.Y - Drt.Pt1.Y) / (Drt.Pt0.X - Drt.Pt1.X)
                C = (Drt.Pt0.Z - Drt.Pt1.Z) / (Drt.Pt0.X - Drt.Pt1.X)
                B = Drt.Pt0.Y - Drt.Pt0.X * A
                D = Drt.Pt0.Z - Drt.Pt0.X * C
                a2 = 1 + A ^ 2 + C ^ 2
                b2 = 2 * (A * B + C * D) - 2 * (Crc.Centre.X + Crc.Centre.Y * A + Crc.Centre.Z * C)
                c2 = Crc.Centre.X ^ 2 + B ^ 2 + Crc.Centre.Y ^ 2 + D ^ 2 + Crc.Centre.Z ^ 2 - (2 * Crc.Centre.Y * B + 2 * Crc.Centre.Z * D + Crc.Rayon ^ 2)
            End If
            Δ = b2 ^ 2 - 4 * a2 * c2
            ' A negative Δ means the line misses the circle: both points are hidden, a message box
            ' tells the user, and the sub returns with their coordinates unchanged.
            If Δ < 0 Then
                'Aucune intersection
                Pt1.Visible = False
                Pt2.Visible = False
                MsgBox("Pas d'intersection", vbInformation, "ATTENTION")
                Exit Sub
            End If

            'Première intersection
            If Drt.Pt0.X = Drt.Pt1.X Then
                If Drt.Pt0.Y = Drt.Pt1.Y Then
                    Pt1.X = Drt.Pt0.X
                    Pt1.Y = Drt.Pt0.Y
                    Pt1.Z = (-b2 + Math.Sqrt(Δ)) / (2 * a2)
                Else
                    Pt1.X = Drt.Pt0.X
                    Pt1.Y = (-b2 + Math.Sqrt(Δ)) / (2 * a2)
                    Pt1.Z = A * Pt1.Y + B
                End If
            Else
                Pt1.X = (-b2 + Math.Sqrt(Δ)) / (2 * a2)
                Pt1.Y = A * Pt1.X + B
                Pt1.Z = C * Pt1.X + D
            End If
            Pt1.Couleur = CouleurParDéfaut
            Pt1.Visible = True

            'Deuxième intersection
            If Drt.Pt0.X = Drt.Pt1.X Then
                If Drt.Pt0.Y = Drt.Pt1.Y Then
                    Pt2.X = Drt.Pt0.X
                    Pt2.Y = Drt.Pt0.Y
                    Pt2.Z = (-b2 - Math.Sqrt(Δ)) / (2 * a2)
                Else
                    Pt2.X = Drt.Pt0.X
                    Pt2.Y = (-b2 - Math.Sqrt(Δ)) / (2 * a2)
                    Pt2.Z = A * Pt2.Y + B
                End If
            Else
                Pt2.X = (-b2 - Math.Sqrt(Δ)) / (2 * a2)
                Pt2.Y = A * Pt2.X + B
                Pt2.Z = C * Pt2.X + D
            End If
            Pt2.Couleur = CouleurParDéfaut
            Pt2.Visible = True
            ' With Δ = 0 the line is tangent and both roots coincide, so only Pt1 stays visible.
            If Δ = 0 Then Pt2.Visible = False
        Else
            Pt1.Visible = False
            Pt2.Visible = False
        End If
    End Sub
    '______________________________________________________________________________________________________
    ':Intersection d'une courbe avec un plan, renvoi une collection de points
    Public Function IntCrbPln(ByVal Crb As CourbeLT, ByVal Pln As Plan) As Collection
        ' Uplan gives the curve parameters where it crosses the plane; each becomes a point in the
        ' same order, so no crossing gives an empty collection.
        Dim Col As Collection = Crb.Uplan(Pln)

        Dim CLT As New Collection
        For Each u As Double In Col
            CLT.Add(Crb.PointU(u))
        Next

        IntCrbPln = CLT
    End Function
    '______________________________________________________________________________________________________
    ':Intersection d'une surface avec un plan, renvoi une collection de polylignes dessinées
    Public Function IntSurfPln(ByVal Surf As Object, ByVal Pln As Plan) As Collection
        Dim Idx1 As Integer         'Indice d'une perforation
        Dim Idx2 As Integer         'Indice d'accrochage à la courbe
        Dim SpnMax As Double = 1000000.0#
        Dim Spn As Double
        Dim u As Double
        Dim v As Double
        ' Trame is used as a 2-D grid of points through late binding; each edge between two
        ' neighbouring grid points is tested as a segment, and a crossing counts only when its
        ' parameter is within 0..1.
        Dim TrameLine As New Droite(0, 1)
        Dim IntPts As New Collection        'Collection d'intersection droite / plan
        Dim UCrb As New Collection          'Abscisses de la courbe
        Dim VCrb As New Collection          'Ordonnées de la courbe

        'Collecte des points d'intersection sur les fils guides
        For i = 0 To UBound(Surf.Trame, 1)
            For j = 0 To UBound(Surf.Trame, 2) - 1
                TrameLine.Pt0 = Surf.Trame(i, j)
                TrameLine.Pt1 = Surf.Trame(i, j + 1)
                u = TrameLine.Uplan(Pln)
                If u >= 0 And u <= 1 Then
                    If i = 0 Or i = UBound(Surf.Trame, 1) Then
                        IntPts.Add(TrameLine.PointU(u), Before:=1)
                        UCrb.Add(i, Before:=1)
                        VCrb.Add(j + u, Before:=1)
                    Else
                        IntPts.Add(TrameLine.PointU(u))
                        UCrb.Add(i)
                        VCrb.Add(j + u)
                    End If
                End If
            Next
        Next
        'Collecte des points d'intersection sur les courbes latérales
        For j = 0 To UBound(Surf.Trame, 2)
            For i = 0 To UBound(Surf.Trame, 1) - 1
                TrameLine.Pt0 = Surf.Trame(i, j)
                TrameLine.Pt1 = Surf.Trame(i + 1, j)
                u = TrameLine.Uplan(Pln)
                If u >= 0 And u <= 1 Then
                    If j = 0 Or j = UBound(Surf.Trame, 2) Then
                        IntPts.Add(TrameLine.PointU(u), Before:=1)
                        UCrb.Add(i + u, Before:=1)
                        VCrb.Add(j, Before:=1)
                    Else
                        IntPts.Add(TrameLine.PointU(u))
                        UCrb.Add(i + u)
                        VCrb.Add(j)
                    End If
                End If
            Next
        Next

        'Assemblage des lignes
        IntSurfPln = New Collection
        ' With no crossing the result is an empty collection.
        If IntPts.Count = 0 Then Exit Function      'Aucun point
        ' The first crossing seeds the module-level CourbeLt1, and its entries are removed from
        ' all three collections together so that they stay aligned.
        CourbeLt1 = New CourbeLT(New Collection)
        CourbeLt1.Lieu.Add(IntPts(1))
        IntPts.Remove(1)
        u = UCrb(1)
        UCrb.Remove(1)
        v = VCrb(1)
        VCrb.Remove(1)

        Idx2 = 1
        ' Greedy chaining: each pass looks for the remaining crossing nearest the last one in (u,
        ' v). SpnMax is reset to one million and keeps that value only when no crossing is left.
        Do
            SpnMax = 1000000.0#
            For i = 1 To IntPts.Count
                Spn = Math.Sqrt((UCrb(i) - u) ^ 2 + (VCrb(i) - v) ^ 2)
                If Spn < SpnMax Then
                    SpnMax = Spn
                    Idx1 = i
                End If
            Next
            ' Two crossings on the edges of one grid cell are at most √2 apart in (u, v); e.g. (3,
            ' 2.5) and (3.4, 2) are about 0.64 apart. So a gap of up to 2 continues the polyline,
            ' and a larger gap starts a separate branch.
            If SpnMax <= 2 Then
                '2≤Surf.Trame.Rank+1 Segments maximum
                Idx2 = Idx1
                u = UCrb(Idx1)
                v = VCrb(Idx1)
                CourbeLt1.Lieu.Add(IntPts(Idx2))
                IntPts.Remove(Idx2)
                UCrb.Remove(Idx2)
                VCrb.Remove(Idx2)
            Else
                'Archivage de la polyligne
                CourbeLt1.Tangenter(Nothing)
                CourbeLt1.Valider()
                CourbeLt1.Visible = True
                IntSurfPln.Add(CourbeLt1)
                ' If crossings remain, a new polyline starts from the first of them, which is a
                ' border crossing whenever one is left.
                If SpnMax < 1000000.0# Then
                    'Reconstruction
                    CourbeLt1 = New CourbeLT(New Collection)
                    Idx1 = 1
                    Idx2 = Idx1
                    u = UCrb(Idx1)
                    v = VCrb(Idx1)
                    CourbeLt1.Lieu.Add(IntPts(Idx2))
                    IntPts.Remove(Idx2)
                    UCrb.Remove(Idx2)
                    VCrb.Remove(Idx2)
                End If
            End If
        Loop Until SpnMax = 1000000.0#
    End Function
    '______________________________________________________________________________________________________
    ':Intersection d'une courbe de Bézier avec un plan, renvoi une collection de points
    Public Function IntBzrPln(ByVal Bzr As Bézier, ByVal Pln As Plan) As Collection
        Dim Abs As Double
        Dim Seg As New Droite(0, 1)

        '___Collecte des points d'intersection sur les segments
        IntBzrPln = New Collection
        ' Points are walked as a polyline from 1 to NbPoints, and each consecutive pair is tested
        ' as a segment.
        For i = 1 To Bzr.NbPoints - 1
            Seg.Pt0 = Bzr.Points(i)
            Seg.Pt1 = Bzr.Points(i + 1)
            Abs = Seg.Uplan(Pln)
            ' The lower bound is exclusive. When u0 and u1 are the segment ends, a crossing
            ' exactly on a shared point is kept once, at the end of the earlier segment, and not
            ' again at the start of the next.
            If Abs > Seg.u0 And Abs <= Seg.u1 Then
                IntBzrPln.Add(Seg.PointU(Abs))
            End If
        Next
    End Function
    '______________________________________________________________________________________________________
    ':Intersection de 2 plans, renvoi une droite
    '<Pln1> Premier plan
    '<Pln2> Deuxième plan
    Public Function Int2Pln(ByVal Pln1 As Plan, ByVal Pln2 As Plan) As Droite
        Dim Vc1 As New Vecteur(Pln1.a, Pln1.b, Pln1.c)
        Dim Vc2 As New Vecteur(Pln2.a, Pln2.b, Pln2.c)
        ' The cross product of the two normals points along the common line. Its length is zero
        ' when the planes are parallel or identical, and the line is then returned hidden.
        Dim VcI As Vecteur = ProdVect(Vc1, Vc2)
        Dim Pln As Plan

        ' Otherwise a third plane with normal VcI gives Int3Pl a solvable system: the determinant
        ' of rows n1, n2 and n1 × n2 equals |n1 × n2|². The point found is moved by 1000·Unité·VcI
        ' in each direction to make the ends of a long segment with u from 0 to 1. Its length
        ' grows with |VcI|, which is not normalized.
        If VcI.Longueur = 0 Then
            Int2Pln = New Droite(0, 1)
            Int2Pln.Visible = False
        Else
            '___Vecteur perpendiculaire à l'intersection
            Pln = New Plan(Nothing, VcI)
            '___Point sur la droite
            Int2Pln.Pt0 = Int3Pl(Pln1, Pln2, Pln).Coor
            '___Point très éloigné
            Int2Pln.Pt1.X = Int2Pln.Pt0.X + VcI.X * 1000 * Unité
            Int2Pln.Pt1.Y = Int2Pln.Pt0.Y + VcI.Y * 1000 * Unité
            Int2Pln.Pt1.Z = Int2Pln.Pt0.Z + VcI.Z * 1000 * Unité
            '___Point très éloigné
            Int2Pln.Pt0.X = Int2Pln.Pt0.X - VcI.X * 1000 * Unité
            Int2Pln.Pt0.Y = Int2Pln.Pt0.Y - VcI.Y * 1000 * Unité
            Int2Pln.Pt0.Z = Int2Pln.Pt0.Z - VcI.Z * 1000 * Unité

            Int2Pln.u0 = 0.0#
            Int2Pln.u1 = 1.0#
            Int2Pln.Visible = True
            Int2Pln.Style = StyleContinu
            Int2Pln.Largeur = 1.0!
            Int2Pln.Couleur = CouleurParDéfaut
        End If
    End Function
    '____________________________________________________________________________________________________
    ':Intersection de 3 plans par la méthode de Cramer, renvoi un point
    '<Pln1> Premier plan
    '<Pln2> Deuxième plan
    '<Pln3> Troisième plan
    Public Function Int3Pl(ByVal Pln1 As Plan, ByVal Pln2 As Plan, ByVal Pln3 As Plan) As Point3D
        '___Construction des deux matrices
        Dim DetMtx As Double
        Dim Matrice(2, 2) As Double
        Dim MtxX(2, 2) As Double
        ' The point defaults to (0,0,0), which is what a caller gets when the determinant is near
        ' zero; only Visible tells the two cases apart.
        Int3Pl = New Point3D(0, 0, 0)   'Valeur par défaut

        ' Row k holds the normal of plane k. By Cramer's rule, the right-hand sides D replace
        ' column 0, 1 or 2 to give X, Y or Z.
        Matrice(0, 0) = Pln1.a
        Matrice(0, 1) = Pln1.b
        Matrice(0, 2) = Pln1.c
        Matrice(1, 0) = Pln2.a
        Matrice(1, 1) = Pln2.b
        Matrice(1, 2) = Pln2.c
        Matrice(2, 0) = Pln3.a
        Matrice(2, 1) = Pln3.b
        Matrice(2, 2) = Pln3.c
        'delta Matrice
        DetMtx = Déterminant(Matrice)
        ' A |det| of 1e-9 or less is treated as singular, as when two planes are parallel or all
        ' three share a line. E.g. planes x = 1, y = 2, z = 3 give the identity matrix, det 1, and
        ' X, Y, Z = 1, 2, 3.
        If Math.Abs(DetMtx) > 0.000000001 Then
            '___Construction des deux matrices
            Int3Pl.Visible = True
            '___X
            MtxX(0, 0) = Pln1.D
            MtxX(1, 0) = Pln2.D
            MtxX(2, 0) = Pln3.D
            MtxX(0, 1) = Matrice(0, 1)
            MtxX(1, 1) = Matrice(1, 1)
            MtxX(2, 1) = Matrice(2, 1)
            MtxX(0, 2) = Matrice(0, 2)
            MtxX(1, 2) = Matrice(1, 2)
            MtxX(2, 2) = Matrice(2, 2)
            Int3Pl.X = Déterminant(MtxX) / DetMtx
            '___Y
            MtxX(0, 0) = Matrice(0, 0)
            MtxX(1, 0) = Matrice(1, 0)
            MtxX(2, 0) = Matrice(2, 0)
            MtxX(0, 1) = Pln1.D
            MtxX(1, 1) = Pln2.D
            MtxX(2, 1) = Pln3.D
            MtxX(0, 2) = Matrice(0, 2)
            MtxX(1, 2) = Matrice(1, 2)
            MtxX(2, 2) = Matrice(2, 2)
            Int3Pl.Y = Déterminant(MtxX) / DetMtx
            '__Z
            MtxX(0, 0) = Matrice(0, 0)
            MtxX(1, 0) = Matrice(1, 0)
            MtxX(2, 0) = Matrice(2, 0)
            MtxX(0, 1) = Matrice(0, 1)
            MtxX(1, 1) = Matrice(1, 1)
            MtxX(2, 1) = Matrice(2, 1)
            MtxX(0, 2) = Pln1.D
            MtxX(1, 2) = Pln2.D
            MtxX(2, 2) = Pln3.D
            Int3Pl.Z = Déterminant(MtxX) / DetMtx
        Else
            Int3Pl.Visible = False
        End If
    End Function
    '____________________________________________________________________________________________________
    ':Calcul le déterminant d'une matrice de 3X3
    '<Matrice>
    Public Function Déterminant(ByVal Matrice As Double(,)) As Double

        ' Sarrus' rule, written as three pairs of one positive and one negative diagonal product;
        ' e.g. the identity matrix gives 1·1·1, every other product is 0, so the result is 1.
        Déterminant = Matrice(0, 0) * Matrice(1, 1) * Matrice(2, 2) - Matrice(0, 2) * Matrice(1, 1) * Matrice(2, 0)
        Déterminant += Matrice(0, 1) * Matrice(1, 2) * Matrice(2, 0) - Matrice(0, 0) * Matrice(1, 2) * Matrice(2, 1)
        Déterminant += Matrice(0, 2) * Matrice(1, 0) * Matrice(2, 1) - Matrice(0, 1) * Matrice(1, 0) * Matrice(2, 2)
    End Function
    '____________________________________________________________________________________________________
    ':Perpendiculaire commune de 2 droites
    Public Function PerpendiculaireCommune(ByVal Drt1 As Droite, ByVal Drt2 As Droite) As Droite
        Dim Vc1 As New Vecteur(Drt1.Pt0, Drt1.Pt1)      'Vecteur de la Ière droite
        Dim Vc2 As New Vecteur(Drt2.Pt0, Drt2.Pt1)      'Vecteur de la IIème droite
        ' VcI = Vc1 × Vc2 is perpendicular to both lines, so it is the direction of the common
        ' perpendicular; Vc3 = Vc2 × VcI is normal to a plane that contains Drt2 and that
        ' direction.
        Dim VcI As Vecteur = ProdVect(Vc1, Vc2)         'Vecteur de l'intersection des 2 plans
        Dim Vc3 As Vecteur = ProdVect(Vc2, VcI)         'Vecteur de la perpendiculaire commune
        Dim Pln As Plan

        ' The default result is hidden and is returned as is when the lines are parallel or nearly
        ' so.
        PerpendiculaireCommune = New Droite(0, 1)
        PerpendiculaireCommune.Visible = 0

        ' Vc2 and VcI are perpendicular, so |Vc3| = |Vc2|·|VcI|; the 0.001 cut-off therefore
        ' depends on the lengths of both input segments as well as on their angle.
        If Vc3.Longueur < 0.001 Then Exit Function
        '___Vecteur perpendiculaire à l'intersection
        Vc3.Longueur = 1
        Pln = New Plan(Drt2.Pt0, Vc3)
        ':Intersection de la droite avec le plan
        PerpendiculaireCommune = New Droite(0, 1)
        ' Drt1 meets that plane at the foot of the common perpendicular on Drt1; Upoint and PointU
        ' then carry that foot onto Drt2 to give the second end.
        PerpendiculaireCommune.Pt0 = IntDrtPln(Drt1, Pln)
        Dim u As Double = Drt2.Upoint(PerpendiculaireCommune.Pt0)
        PerpendiculaireCommune.Pt1 = Drt2.PointU(u)
    End Function
#End Region
End Module
