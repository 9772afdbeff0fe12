''' <summary>
''' The slips of the geometry module, each with the input it was seen to fail on.
''' </summary>
Public Class GéométrieTests

    Friend Shared Sub Près(X As Double, Y As Double, Z As Double, P As Coordonnées)
        Assert.Equal(X, P.X, 3) : Assert.Equal(Y, P.Y, 3) : Assert.Equal(Z, P.Z, 3)
    End Sub

    ''' <summary>The matrix FeuilleMère gives a new 2D sheet: sheet (H, V, depth) is (H, -depth, V) in space.</summary>
    Friend Shared Function MatriceFace() As Double(,)
        Dim M(2, 2) As Double
        M(0, 0) = 1 : M(2, 1) = 1 : M(1, 2) = -1
        Return M
    End Function

    ''' <summary>An arc as the sheet builds one (Planche.CercleCentrePoint) or as a plain 3D arc.</summary>
    Friend Shared Function Arc(Centre As Coordonnées, Rayon As Double, Optional A0 As Double = 0, Optional A1 As Double = 2 * Math.PI,
                               Optional M As Double(,) = Nothing) As Cercle
        Dim C As New Cercle(A0, A1)
        If M IsNot Nothing Then
            For i = 0 To 2
                For j = 0 To 2
                    C.Matrice(i, j) = M(j, i)
                Next
            Next
        End If
        C.Vecteur = New Vecteur(Centre.X, Centre.Y, Centre.Z)
        C.Rayon = Rayon
        C.Valider(36)
        C.Visible = True
        Return C
    End Function

    <Fact>
    Public Sub UnClicPrèsDuCentreDUnCercleDéplaceLeCentre()
        Dim M As Double(,) = MatriceFace()
        Dim C As Cercle = Arc(New Coordonnées(0, 0, 0), 10, M:=M)
        ' The click ray through sheet (1, 0), built as Dessin builds it.
        DClick = New Droite(0, 1)
        DClick.Pt0 = Replace(New Coordonnées(1, 0, -1000000), M, New Vecteur())
        DClick.Pt1 = Replace(New Coordonnées(1, 0, 1000000), M, New Vecteur())
        TypEdit = -1 : IdEdit = -1
        RepèreDansCercle(C)
        Assert.Equal(0S, TypEdit)
        Assert.Equal(0, IdEdit)
    End Sub

    <Fact>
    Public Sub OptimisePointsSuitLaCourbeJusquAuBout()
        ' 50 points along X, then a quarter circle of radius 5 centred (49, 5) in ten steps.
        Dim Nuage As New Collection, Orientation As New Collection
        For k = 0 To 49
            Nuage.Add(New Coordonnées(k, 0, 0)) : Orientation.Add(New Vecteur(1, 0, 0))
        Next
        For s = 1 To 10
            Dim a As Double = -Math.PI / 2 + s * Math.PI / 20
            Nuage.Add(New Coordonnées(49 + 5 * Math.Cos(a), 5 + 5 * Math.Sin(a), 0))
            Orientation.Add(New Vecteur(-Math.Sin(a), Math.Cos(a), 0))
        Next
        Dim Gardés As Collection = OptimisePoints(Nuage, 0.1, Orientation)
        ' Kept: the start, the arc at -72°, -54°, -36°, -18°, and the end (54, 5).
        Assert.Equal(6, Gardés.Count)
        Assert.Equal(6, Orientation.Count)
        Près(53.755, 3.455, 0, Gardés(5))
        Près(54, 5, 0, Gardés(6))
    End Sub

    <Fact>
    Public Sub DeuxCerclesSeCoupentSurLaPerpendiculaireAuPremierCentre()
        Dim C1 As Cercle = Arc(New Coordonnées(0, 0, 0), 4)
        Dim C2 As Cercle = Arc(New Coordonnées(3, 0, 0), 5)
        ' 3-4-5 triangle: the crossing (0, 4) is right above the first centre.
        Près(0, 4, 0, Intersect2Cercles(C1, C2, New Coordonnées(0.5, 3, 0)))
        Près(0, 4, 0, Intersect2Cercles(C2, C1, New Coordonnées(0.5, 3, 0)))
    End Sub

    <Fact>
    Public Sub UnArcPlusCourtQuUnPasEstTracéEtFaitUneSurface()
        ' Radius 50 gives a 15° step; the arc spans 10°.
        Dim A As Cercle = Arc(New Coordonnées(0, 0, 0), 50, 0, 10 * Math.PI / 180)
        Assert.Equal(3, A.Points.Count)
        Près(50, 0, 0, A.Points(1))
        Près(49.24, 8.682, 0, A.Points(3))
        Dim Génératrices As New Collection
        Génératrices.Add(A)
        Génératrices.Add(Arc(New Coordonnées(0, 0, 10), 50, 0, 10 * Math.PI / 180))
        Dim S As New Surface(Génératrices)
        Dim Validée As Boolean
        Dim Fil As New Threading.Thread(Sub() Validée = S.Valider()) With {.IsBackground = True}
        Fil.Start()
        Assert.True(Fil.Join(10000), "Surface.Valider ne finit pas")
        Assert.True(Validée)
    End Sub

    <Fact>
    Public Sub UneRacineTripleEstUniqueEtUnNombreSeLitDansLaCultureCourante()
        ' (x − 1)³ has the single root 1.
        Dim R As Collection = RacineDegré3(1, -3, 3, -1)
        Assert.Equal(1, R.Count)
        Assert.Equal(1.0, CDbl(R(1)), 9)
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Assert.Equal(12.5, Numcara("12.5"), 9)
            Assert.Equal(12.5, Numcara("12,5"), 9)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub UnCercleCoupeUneCourbeOùElleLeTraverseEtUneIsoVAAuMoinsDeuxPoints()
        ' The first segment, at 10.5, passes 0.1 from the click but misses the circle of radius 10;
        ' the second, at x = 5, crosses it at (5, √75).
        Dim C As Cercle = Arc(New Coordonnées(0, 0, 0), 10)
        Dim K As New CourbeLT(New Collection) With {.Points = New Collection}
        K.Points.Add(New Coordonnées(-5, 10.5, 0))
        K.Points.Add(New Coordonnées(5, 10.5, 0))
        K.Points.Add(New Coordonnées(5, -20, 0))
        Près(5, Math.Sqrt(75), 0, IntersectCercleCourbeLT(C, K, New Coordonnées(0, 10.4, 0)))
        ' A patch on networks of 2 and 3 points.
        Dim S As New SurfaceBézier(New Collection From {
            New Collection From {New Coordonnées(0, 0, 0), New Coordonnées(10, 0, 0)},
            New Collection From {New Coordonnées(0, 10, 0), New Coordonnées(5, 12, 0), New Coordonnées(10, 10, 0)}})
        Assert.True(S.Valider(2, -1))
        Dim Iso As CourbeLT = S.IsoV(0.5)
        Assert.InRange(Iso.Points.Count, 2, Integer.MaxValue)
        Assert.All(Iso.Points.Cast(Of Coordonnées), Sub(P) Assert.False(Double.IsNaN(P.X) Or Double.IsNaN(P.Y) Or Double.IsNaN(P.Z)))
    End Sub

    <Fact>
    Public Sub UnArcMontéDansUnMiroirCommenceAuMiroirDeSonDébut()
        Dim A As Cercle = Arc(New Coordonnées(1, 2, 3), 4, 0.3, 1.2)
        Dim Miroir(2, 2) As Double
        Miroir(0, 0) = 1 : Miroir(1, 1) = 1 : Miroir(2, 2) = -1
        ' The start (1 + 4 cos 0.3, 2 + 4 sin 0.3, 3) mirrored in z = 0.
        Près(4.821, 3.182, -3, A.MontageRapide(Miroir).Points(1))
    End Sub
End Class
