''' <summary>
''' The rules the geometry jobs rest on: frame changes, planes, circles, tangents and moves.
''' </summary>
Public Class GéométrieRèglesTests

    Private Shared Sub Près(X As Double, Y As Double, Z As Double, P As Coordonnées)
        GéométrieTests.Près(X, Y, Z, P)
    End Sub

    <Fact>
    Public Sub DéplaceEtReplaceChangentDeRepèreEtSAnnulent()
        ' Rows (0,1,0), (-1,0,0), (0,0,1) send (1,0,0) to (0,1,0); the translation comes after.
        Dim M(2, 2) As Double
        M(0, 1) = 1 : M(1, 0) = -1 : M(2, 2) = 1
        Dim V As New Vecteur(1, 2, 3)
        Près(1, 3, 3, Déplace(New Coordonnées(1, 0, 0), M, V))
        Près(1, 0, 0, Replace(New Coordonnées(1, 3, 3), M, V))
        ' With two arguments there is no translation.
        Dim R(2, 2) As Double
        R(0, 0) = 0.6 : R(0, 1) = 0.8 : R(1, 0) = -0.8 : R(1, 1) = 0.6 : R(2, 2) = 1
        Près(-1, 2, 3, Déplace(New Coordonnées(1, 2, 3), R))
        Près(1, 2, 3, Replace(Déplace(New Coordonnées(1, 2, 3), R), R))
        Près(1, 2, 3, Déplace(New Coordonnées(1, 2, 3), Nothing))
    End Sub

    <Fact>
    Public Sub LesPlansEtLeursIntersections()
        Dim Horizontal As New Plan(New Coordonnées(5, 2, 3), New Vecteur(0, 0, 2))
        Assert.Equal(1, Horizontal.c, 9) : Assert.Equal(3, Horizontal.D, 9)
        ' x + y + z = 1 through its three axis points.
        Dim Oblique As New Plan(New Coordonnées(1, 0, 0), New Coordonnées(0, 1, 0), New Coordonnées(0, 0, 1))
        Dim s As Double = 1 / Math.Sqrt(3)
        Assert.Equal(s, Oblique.a, 9) : Assert.Equal(s, Oblique.b, 9) : Assert.Equal(s, Oblique.c, 9) : Assert.Equal(s, Oblique.D, 9)
        Dim Diagonale As New Droite(0, 1) With {.Pt0 = New Coordonnées(0, 0, 0), .Pt1 = New Coordonnées(1, 1, 1)}
        Près(1 / 3, 1 / 3, 1 / 3, IntDrtPln(Diagonale, Oblique))
        ' z = 3 and x = 1 meet along the line x = 1, z = 3, in direction Y.
        Dim Frontal As New Plan(New Coordonnées(1, 0, 0), New Vecteur(1, 0, 0))
        Dim Ligne As Droite = Int2Pln(Horizontal, Frontal)
        Assert.True(Ligne.Visible)
        Près(1, -1000, 3, Ligne.Pt0) : Près(1, 1000, 3, Ligne.Pt1)
        Dim Point As Point3D = Int3Pl(Frontal, New Plan(New Coordonnées(0, 2, 0), New Vecteur(0, 1, 0)), Horizontal)
        Assert.True(Point.Visible)
        Près(1, 2, 3, Point.Coor)
        Assert.False(Int3Pl(Frontal, New Plan(New Coordonnées(4, 0, 0), New Vecteur(1, 0, 0)), Horizontal).Visible)
    End Sub

    <Fact>
    Public Sub UnCercleParTroisPoints()
        Dim C As New Cercle(New Point3D(1, 0, 0), New Point3D(0, 1, 0), New Point3D(0, 0, 1))
        Près(1 / 3, 1 / 3, 1 / 3, C.Centre.Coor)
        Assert.Equal(Math.Sqrt(6) / 3, C.Rayon, 9)
        ' Its points lie on the sphere of that radius and in the plane x + y + z = 1.
        For Each P As Coordonnées In C.Points
            Assert.Equal(C.Rayon, DistPP(P, C.Centre.Coor), 9)
            Assert.Equal(1, P.X + P.Y + P.Z, 9)
        Next
    End Sub

    <Fact>
    Public Sub LesTangentesSurUneFeuilleDeFace()
        Dim M As Double(,) = GéométrieTests.MatriceFace()
        Dim Feuille As New Dessin
        Feuille.Matrice = M
        ' Circle centre (1, 0, 2), radius 6, in the sheet's plane XZ; from (11, 0, 2), 10 away,
        ' the tangent is 8 long and touches at 3.6 along and 4.8 across.
        Dim C As Cercle = GéométrieTests.Arc(New Coordonnées(1, 0, 2), 6, M:=M)
        Dim T As Droite = DrtTangCrcl(New Coordonnées(11, 0, 2), New Coordonnées(4.5, 0, 7), C, Feuille)
        Près(4.6, 0, 6.8, T.Pt0)
        Près(11, 0, 2, T.Pt1)
        ' Fillet of radius 2 between the X axis and the Z axis, clicked on their positive halves.
        Dim AxeX As New Droite(0, 1) With {.Pt1 = New Coordonnées(10, 0, 0)}
        Dim AxeZ As New Droite(0, 1) With {.Pt1 = New Coordonnées(0, 0, 10)}
        Dim Congé As Cercle = CercleTangent2droites(AxeX, New Coordonnées(5, 0, 0), AxeZ, New Coordonnées(0, 0, 5), 2, Feuille)
        Près(2, 0, 2, Congé.Centre.Coor)
        Assert.Equal(2, Congé.Rayon, 9)
        Près(4, 0, 2, Congé.Points(1))
    End Sub

    Private Shared Function Bouge(D As Déplacement, X As Double, Y As Double, Z As Double) As Coordonnées
        Return Monter(New Point3D(X, Y, Z), D.Matrice, D.Vecteur).Coor
    End Function

    <Fact>
    Public Sub LesDéplacements()
        ' Homothety 2 about (1, 0, 0).
        Près(5, 0, 0, Bouge(New Déplacement(2, New Coordonnées(1, 0, 0)), 3, 0, 0))
        ' Quarter turn about the vertical through (1, 1), counter-clockwise seen from above.
        Dim Axe As New Droite(0, 1) With {.Pt0 = New Coordonnées(1, 1, 0), .Pt1 = New Coordonnées(1, 1, 5)}
        Près(1, 2, 0, Bouge(New Déplacement(Axe, Math.PI / 2), 2, 1, 0))
        ' Mirror in z = 2, and affinity 0.5 towards it.
        Dim Z2 As New Plan(New Coordonnées(0, 0, 2), New Vecteur(0, 0, 1))
        Près(1, 2, -1, Bouge(New Déplacement(Z2), 1, 2, 5))
        Près(1, 2, 4, Bouge(New Déplacement(0.5, Z2), 1, 2, 6))
        ' Affinity 2 from the Z axis.
        Dim AxeZ As New Droite(0, 1) With {.Pt1 = New Coordonnées(0, 0, 1)}
        Près(2, 2, 5, Bouge(New Déplacement(2, AxeZ), 1, 1, 5))
        ' The plane z = 0 onto the plane x = 0 through (0, 5, 0): its normal goes to the new one.
        Dim Z0 As New Plan(New Coordonnées(0, 0, 0), New Vecteur(0, 0, 1))
        Dim X0 As New Plan(New Coordonnées(0, 5, 0), New Vecteur(1, 0, 0))
        Près(3, 5, 0, Bouge(New Déplacement(Z0, X0), 0, 0, 3))
    End Sub

    <Fact>
    Public Sub MonterEtDémonter()
        Dim M(2, 2) As Double
        M(0, 1) = 1 : M(1, 0) = -1 : M(2, 2) = 1
        Dim V As New Vecteur(1, 2, 3)
        Dim D As New Droite(0, 1) With {.Pt0 = New Coordonnées(1, 0, 0), .Pt1 = New Coordonnées(1, 1, 0)}
        Dim Montée As Droite = Monter(D, M, V)
        Près(1, 3, 3, Montée.Pt0) : Près(0, 3, 3, Montée.Pt1)
        Près(1, 1, 0, CType(Démonter(Montée, M, V), Droite).Pt1)
        ' An arc through a mirror keeps its points: the start (4.821, 3.182, 3) goes to z = -3, and back.
        Dim Miroir(2, 2) As Double
        Miroir(0, 0) = 1 : Miroir(1, 1) = 1 : Miroir(2, 2) = -1
        Dim A As Cercle = GéométrieTests.Arc(New Coordonnées(1, 2, 3), 4, 0.3, 1.2)
        Dim Reflet As Cercle = Monter(A, Miroir)
        Près(4.821, 3.182, -3, Reflet.Points(1))
        Près(1 + 4 * Math.Cos(1.2), 2 + 4 * Math.Sin(1.2), -3, Reflet.Points(Reflet.Points.Count))
        Près(4.821, 3.182, 3, CType(Démonter(Reflet, Miroir), Cercle).Points(1))
    End Sub
End Class
