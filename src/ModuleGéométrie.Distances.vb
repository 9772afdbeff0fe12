' Distance helpers that measure how far a point or a line lies from a plane, a picto outline, a
' circle, a polyline or another line. Several also return the nearest point through a ByRef
' argument. The Bézier and CourbeLT searches walk their point lists: each segment goes through
' DistDD with Infini = False, and each point goes through DistPD, keeping the smallest result. The
' value 1000000 serves throughout as the "no usable distance" result.
Partial Module ModuleGéométrie

    Public Function DistPtPln(ByVal Pt As Point3D,
                              ByVal Pln As Plan) As Double
        ' Evaluates the plane equation, which is a signed distance when (a, b, c) has unit length;
        ' e.g. a = b = 0, c = 1, D = 2 gives 3 for Z = 5 and -2 for Z = 0.
        Return Pln.a * Pt.X + Pln.b * Pt.Y + Pln.c * Pt.Z - Pln.D
    End Function

    Public Function DistPicto(ByVal Pln As Plan,
                              ByVal Drt As Droite) As Double
        Dim Res As Double = 1000000
        Dim VDir As Vecteur = New Vecteur(Drt.Pt0, Drt.Pt1)
        Dim VNorm As Vecteur = New Vecteur(Pln.a, Pln.b, Pln.c)
        Dim ps As Double = ProdScal(VDir, VNorm)
        ' A direction nearly perpendicular to the normal means the line runs almost parallel to
        ' the plane, so no intersection is computed.
        If Math.Abs(ps) < 0.0000001 Then Return 1000000 ' pas d'intersection avec le plan sup
        Dim Min As Double = 1000000
        Dim D As Double
        Dim Q As Coordonnées = IntDrtPln(Drt, Pln)
        ' R is the intersection passed through the plane's Matrice and Décalage so it can be
        ' compared with the picto points, which are placed at Z = 0 after division by echelle; Q
        ' is then reused as scratch.
        Dim R As Coordonnées = Replace(Q, Pln.Matrice, Pln.Décalage)
        For i = 1 To Picto.Count - 1
            Q.X = Picto(i).X / echelle
            Q.Y = Picto(i).Y / echelle
            Q.Z = 0
            D = DistPP(R, Q)
            If D < Min Then
                Min = D
                Res = D
            End If
        Next
        Return Res
    End Function

    Public Function DistDC(ByVal drt As Droite,
                           ByVal Crc As Cercle,
                           ByRef où As Coordonnées) As Double
        ' retourne la distance entre la droite et le cercle
        ' intersection de la droite avec le plan du cercle
        Dim D As Double
        Où = IntDrtPln(drt, Crc.Plan)
        Dim VDir As Vecteur = New Vecteur(Crc.Centre.Coor, Où)
        ' Distance from the circle is the gap between the radial distance and the radius; e.g.
        ' with centre at the origin, radius 2 and the intersection at (5, 0, 0), D = 3.
        D = Math.Abs(VDir.Longueur - Crc.Rayon)
        ' Shrinking the radial vector to the radius moves Où onto the circle, to (2, 0, 0) in the
        ' example.
        VDir.Longueur = Crc.Rayon
        Où.X = Crc.Centre.X + VDir.X
        Où.Y = Crc.Centre.Y + VDir.Y
        Où.Z = Crc.Centre.Z + VDir.Z
        Return D
    End Function

    Public Function DistDrtBzr(ByVal Dclick As Droite,
                         ByVal Bzr As Bézier,
                         ByRef Où As Coordonnées) As Double
        Dim Sg As New Droite(0, 1)
        Dim D0, D As Double
        Dim Pt As Coordonnées
        D0 = 1000000
        For I = 1 To Bzr.Taille - 1
            Sg.Pt0 = Bzr(I)
            Sg.Pt1 = Bzr(I + 1)
            ' With Infini = False an out-of-range closest point yields 1000000, so the point check
            ' below covers those cases; Où stays unchanged if nothing beats 1000000.
            D = DistDD(Sg, Dclick, False, Pt)
            If D < D0 Then
                D0 = D
                Où = Pt
            End If
            D = DistPD(Bzr(I), Dclick)
            If D < D0 Then
                D0 = D
                Où = Bzr(I)
            End If
        Next I
        Return D0
    End Function

    Public Function DistDrtCLT(ByVal Dclk As Droite,
                               ByVal CLT As CourbeLT,
                               ByRef Où As Coordonnées) As Double
        Dim Sg As New Droite(0, 1)
        Dim D0, D As Double
        Dim Pt As Coordonnées
        D0 = 1000000
        ' With no point list, 1000000 is returned and Où is left untouched.
        If CLT.Points Is Nothing Then Return D0
        For I = 1 To CLT.Points.Count - 1
            Sg.Pt0 = CLT.Points(I)
            Sg.Pt1 = CLT.Points(I + 1)
            D = DistDD(Sg, Dclk, False, Pt)
            If D < D0 Then
                D0 = D
                Où = Pt
            End If
            D = DistPD(CLT.Points(I), Dclk)
            If D < D0 Then
                D0 = D
                Où = CLT.Points(I)
            End If
        Next I
        Return D0
    End Function

    Public Function DistPtElément(ByVal Pt As Coordonnées,
                                  ByVal Elément As Object) As Double
        ' Late-bound call: the element must expose ProjPoint, otherwise a run-time member error is
        ' raised.
        Return DistPP(Pt, Elément.ProjPoint(Pt))
    End Function

    Public Function DistDD(ByVal Drt1 As Droite, ByVal Drt2 As Droite, ByVal Infini As Boolean, ByRef où As Coordonnées) As Double
        'renvoie la distance entre deux droites et le point de la première droite
        ' au minimum de distance entre les droites
        Dim D As Double
        Dim VDir As Vecteur = New Vecteur(Drt1.Pt0, Drt1.Pt1)
        Dim VDirB As Vecteur = New Vecteur(Drt2.Pt0, Drt2.Pt1)
        Dim VNorm As Vecteur = ProdVect(VDir, VDirB)
        ' Ortho is perpendicular to Drt2 and to the common normal, so a plane through Drt2 with
        ' this normal contains the shortest connecting segment.
        Dim Ortho As Vecteur = ProdVect(VDirB, VNorm)
        ' Parallel lines give a near-zero cross product; 1000000 is returned, with où set to the
        ' midpoint of Drt1's two points.
        If Ortho.Longueur < 0.000001 Then
            'droites parallèles
            D = (DistPD(Drt1.Pt0, Drt2) + DistPD(Drt1.Pt0, Drt2)) / 2
            où.X = (Drt1.Pt0.X + Drt1.Pt1.X) / 2
            où.Y = (Drt1.Pt0.Y + Drt1.Pt1.Y) / 2
            où.Z = (Drt1.Pt0.Z + Drt1.Pt1.Z) / 2
            Return 1000000
        End If
        Ortho.Longueur = 1
        Dim Plan As New Plan(Drt2.Pt0, Ortho)
        Dim Pt1, Pt2 As Coordonnées
        Dim u1, u2 As Double
        ' Drt1 meets that plane at its point closest to Drt2, and projecting it on Drt2 through
        ' Upoint gives the matching point.
        Pt1 = IntDrtPln(Drt1, Plan)
        où = Pt1
        u2 = Drt2.Upoint(Pt1)
        Pt2 = Drt2(u2)
        D = DistPP(Pt1, Pt2)
        ' For segments, a closest point whose parameter falls outside u0..u1 on either line turns
        ' the result into 1000000.
        If Not Infini Then
            ' approximation (ne donne pas toujours le bon résultat)
            u1 = Drt1.Upoint(Pt1)
            ' vérifie si le point est entre les points de la droite
            If u1 < Drt1.u0 Or u1 > Drt1.u1 Then D = 1000000
            u2 = Drt2.Upoint(Pt2)
            If u2 < Drt2.u0 Or u2 > Drt2.u1 Then D = 1000000
        End If
        Return D
    End Function


End Module
