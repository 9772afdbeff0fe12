' Defines the 3D value types used by the drawing geometry (coordinates, points with drawing
' attributes, vectors, planes) and the routines that build lines and circles tangent to given
' lines and circles, plus a point-cloud reducer. Every tangent routine except
' CercleTangentDroiteCentre follows the same sequence. Its inputs first go through Déplace or
' Monter with the drawing's Matrice. The construction is then done on those results with DistPP,
' DistPD, ProjectPtDrt and the Intersect helpers. The result goes through Démonter with the same
' matrix before it is returned. The click coordinates passed with each shape choose the side of an
' offset or which of two intersections to keep.
Partial Module ModuleGéométrie
    ''' <summary>
    ''' Bare coordinate triple with no drawing attributes; Point3D and Vecteur both have
    ''' constructors that take it.
    ''' </summary>
    <Serializable()> Public Structure Coordonnées
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Sub New(abscisse As Double, Ordonnée As Double, Cote As Double)
            X = abscisse
            Y = Ordonnée
            Z = Cote
        End Sub
    End Structure

    ''' <summary>
    ''' X, Y and Z read and write through Coor, so the properties and Coor cannot disagree. Both
    ''' constructors set Couleur and Visible, but leave Style unallocated and Lien at zero.
    ''' </summary>
    <Serializable()> Public Structure Point3D
        Public Coor As Coordonnées                                       'coordonnées
        Public Property X As Double
            Get
                Return Coor.X
            End Get
            Set(value As Double)
                Coor.X = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Coor.Y
            End Get
            Set(value As Double)
                Coor.Y = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Coor.Z
            End Get
            Set(value As Double)
                Coor.Z = value
            End Set
        End Property
        Public Couleur As Color
        Public Style() As Single                                         'style de dessin
        Public Visible As Boolean                                        'représentation visible ou invisible
        Public Lien As Long
        Public Sub New(Abscisse As Double, Ordonnée As Double, Cote As Double)
            Coor.X = Abscisse
            Coor.Y = Ordonnée
            Coor.Z = Cote
            Couleur = CouleurParDéfaut
            Visible = True
        End Sub
        Public Sub New(Coordonnées As Coordonnées)
            Coor = Coordonnées
            Couleur = CouleurParDéfaut
            Visible = True
        End Sub
    End Structure
    <Serializable()> Public Structure Vecteur
        Public X As Double
        Public Y As Double
        Public Z As Double
        ''' <summary>
        ''' Reading gives the Euclidean norm. Writing rescales each component by value/Lo and keeps
        ''' the direction, so (3,4,0) set to 10 becomes (6,8,0). A negative value reverses the
        ''' direction. A zero vector is left unchanged, so it cannot be given a length.
        ''' </summary>
        Public Property Longueur As Double                                       'norme du vecteur géométrique
            Get
                Return Math.Sqrt(X ^ 2 + Y ^ 2 + Z ^ 2)
            End Get
            Set(value As Double)
                Dim Lo As Double = Math.Sqrt(X ^ 2 + Y ^ 2 + Z ^ 2)
                If Lo = 0 Then Exit Property
                X = X * value / Lo
                Y = Y * value / Lo
                Z = Z * value / Lo
            End Set
        End Property
        ''' <summary>
        ''' Result points from the first argument to the second (Extrémité minus Origine).
        ''' </summary>
        Public Sub New(Origine As Point3D, Extrémité As Point3D)
            X = Extrémité.X - Origine.X
            Y = Extrémité.Y - Origine.Y
            Z = Extrémité.Z - Origine.Z
        End Sub
        Public Sub New(Origine As Coordonnées, Extrémité As Coordonnées)
            X = Extrémité.X - Origine.X
            Y = Extrémité.Y - Origine.Y
            Z = Extrémité.Z - Origine.Z
        End Sub
        ''' <summary>
        ''' Sum of the two vectors, not their difference.
        ''' </summary>
        Public Sub New(V1 As Vecteur, V2 As Vecteur)
            X = V1.X + V2.X
            Y = V1.Y + V2.Y
            Z = V1.Z + V2.Z
        End Sub
        Public Sub New(Vx As Double, Vy As Double, Vz As Double)
            X = Vx
            Y = Vy
            Z = Vz
        End Sub
    End Structure
    <Serializable()> Partial Public Structure Plan
        Public Matrice(,) As Double                       'matrice(3,3)
        Public Décalage As Vecteur                         'décalage
        Public Couleur As Color
        Public Style() As Single                                         'style de dessin
        Public Visible As Boolean                          'représentation visible ou invisible
        ''' <summary>
        ''' Builds a frame from the normal Vct1. Row 2 of Matrice is Vct1 scaled to length 1, and
        ''' rows 1 and 0 come from ProdVect. Décalage stores Crd. A zero normal falls back to
        ''' (1,0,0).
        ''' </summary>
        Public Sub New(Crd As Coordonnées, Vct1 As Vecteur)
            Dim Vct2 As Vecteur, Vct3 As Vecteur
            If Vct1.Longueur = 0 Then Vct1 = New Vecteur(1, 0, 0)
            Vct1.Longueur = 1
            ' The helper axis is never the axis Vct1 mostly points along, so it cannot be close to
            ' Vct1. Example: Vct1=(0,0,5) becomes (0,0,1); neither X nor Y dominates, so the
            ' helper is (1,0,0).
            If (Math.Abs(Vct1.X) >= Math.Abs(Vct1.Y)) And (Math.Abs(Vct1.X) >= Math.Abs(Vct1.Z)) Then  'composante X de V1 dominante
                Vct3 = New Vecteur(0, 1, 0)
            ElseIf (Math.Abs(Vct1.Y) >= Math.Abs(Vct1.X)) And (Math.Abs(Vct1.Y) >= Math.Abs(Vct1.Z)) Then  'composante Y de V1 dominante
                Vct3 = New Vecteur(0, 0, 1)
            Else  'composante Z de V1 dominante
                Vct3 = New Vecteur(1, 0, 0)
            End If
            Vct2 = ProdVect(Vct1, Vct3)
            Vct2.Longueur = 1
            ' Vct3 is recomputed from Vct2 and Vct1 instead of keeping the fixed helper axis.
            Vct3 = ProdVect(Vct2, Vct1)
            Matrice = New Double(2, 2) {}
            Matrice(0, 0) = Vct3.X
            Matrice(0, 1) = Vct3.Y
            Matrice(0, 2) = Vct3.Z
            Matrice(1, 0) = Vct2.X
            Matrice(1, 1) = Vct2.Y
            Matrice(1, 2) = Vct2.Z
            Matrice(2, 0) = Vct1.X
            Matrice(2, 1) = Vct1.Y
            Matrice(2, 2) = Vct1.Z
            Décalage.X = Crd.X
            Décalage.Y = Crd.Y
            Décalage.Z = Crd.Z
            Couleur = CouleurPlan
            Visible = True
        End Sub
    End Structure
    Public Function DrtTang2Crcl(Point1 As Coordonnées, point2 As Coordonnées, Crcl1 As Cercle, Crcl2 As Cercle, Dess1 As Dessin) As Droite
        ' créer la droite Drt1 de longueur Crcl1.Rayon parallèle à la droite D3=projection orthogonale(D1;D2)
        ' si Où2 est à l'intérieur du cercle Crcl2 => rien
        ' si Où1 est à l'intérieur du cercle Crcl1 => rien
        ' si les deux cercles sont concentriques => 2 droites parallèles
        ' si  deux cercles sont tangents => 2 droites parallèles
        ' si | Crcl1.Rayon - Crcl2.Rayon | > distance des centres des cercles => 2 droites extérieurs orientées
        ' si  Crcl1.Rayon + Crcl2.Rayon > distance des centres des cercles => 2 droites extérieurs croisées
        Dim Cercl3 As Cercle
        Dim Vect As Vecteur
        Dim DistCrcl As Double
        Dim Coor1 As Coordonnées, Coor2 As Coordonnées, Coor3 As Coordonnées, coor4 As Coordonnées, coor5st As Coordonnées
        Dim Drt1 As Droite, Drt2 As Droite
        ' All geometry below works on the values returned by Déplace and Monter. The chosen line
        ' goes back through Démonter before it is returned.
        Point1 = Déplace(Point1, Dess1.Matrice, Nothing)
        point2 = Déplace(point2, Dess1.Matrice, Nothing)
        Crcl1 = Monter(Crcl1, Dess1.Matrice, Nothing)
        Crcl2 = Monter(Crcl2, Dess1.Matrice, Nothing)
        ' initialiser les variables
        Cercl3 = New Cercle(0, 2 * Math.PI)
        Drt1 = New Droite(0, 1)
        Drt2 = New Droite(0, 1)
        DistCrcl = DistPP(Crcl1.Centre.Coor, Crcl2.Centre.Coor)
        ' si Où2 est à l'intérieur du cercle Crcl2 ou Où1 à l'intérieur de Crcl1 => rien
        If ((DistCrcl + Crcl1.Rayon <= Crcl2.Rayon) Or (DistCrcl + Crcl2.Rayon <= Crcl1.Rayon)) Then
        Else
            ' Overlapping circles only have outer tangents. Circles farther apart than the sum of
            ' the radii also get a crossing tangent, which the Else branch computes.
            If DistCrcl < Crcl1.Rayon + Crcl2.Rayon Then
                ' With near-equal radii, the length r2*d/(r1-r2) used below would divide by almost
                ' zero. The tangent is built parallel to the line of centres instead, shifted by
                ' Rayon toward Point1's side.
                If Math.Abs(Crcl1.Rayon - Crcl2.Rayon) < 0.0001 Then
                    Drt1.Pt0 = Crcl1.Centre.Coor
                    Drt1.Pt1 = Crcl2.Centre.Coor
                    Drt1.u0 = 0
                    Drt1.u1 = 1
                    ' Vect runs from the centre line to Point1. Only X and Y are set, and Z is
                    ' still 0 on this path. If Point1 lies on the centre line, Vect is zero and
                    ' the line is not shifted.
                    Coor3 = ProjectPtDrt(Point1, Drt1)
                    Vect.X = Point1.X - Coor3.X
                    Vect.Y = Point1.Y - Coor3.Y
                    Vect.Longueur = Crcl1.Rayon
                    Drt2.Pt0.X = Crcl1.Centre.X + Vect.X
                    Drt2.Pt0.Y = Crcl1.Centre.Y + Vect.Y
                    Drt2.Pt0.Z = Point1.Z
                    Drt2.Pt1.X = Crcl2.Centre.X + Vect.X
                    Drt2.Pt1.Y = Crcl2.Centre.Y + Vect.Y
                    Drt2.Pt1.Z = Point1.Z
                Else
                    Vect = New Vecteur(Crcl1.Centre, Crcl2.Centre)
                    ' Places coor5st at the outer homothety centre. Example: C1=(0,0), r1=2,
                    ' C2=(4,0), r2=1, d=4 gives length 4, so coor5st=(8,0). With r1<r2 the length
                    ' is negative, the setter flips Vect, and coor5st lands beyond C1.
                    Vect.Longueur = Crcl2.Rayon * DistCrcl / (Crcl1.Rayon - Crcl2.Rayon)  'longueur = rayon*d2/d1
                    coor5st.X = Crcl2.Centre.X + Vect.X
                    coor5st.Y = Crcl2.Centre.Y + Vect.Y
                    coor5st.Z = Crcl2.Centre.Z
                    ' Cercl3 has the segment from coor5st to C1 as its diameter. It meets Crcl1
                    ' where the radius is perpendicular to the line from coor5st, which is the
                    ' tangent point. Point1 is the hint that picks between the two intersections.
                    Cercl3.Vecteur.X = (coor5st.X + Crcl1.Centre.X) / 2
                    Cercl3.Vecteur.Y = (coor5st.Y + Crcl1.Centre.Y) / 2
                    Cercl3.Vecteur.Z = Crcl2.Centre.Z
                    Cercl3.Rayon = DistPP(coor5st, Cercl3.Centre.Coor)
                    Coor1 = Intersect2Cercles(Cercl3, Crcl1, Point1)
                    Vect = New Vecteur(coor5st, Coor1)
                    ' Scaling the vector from coor5st to Coor1 by r2/r1 maps the tangent point on
                    ' Crcl1 to the matching point on Crcl2. In the example, the ratio 0.5 puts
                    ' Coor3 halfway from (8,0) to Coor1.
                    Coor3.X = coor5st.X + Vect.X * Crcl2.Rayon / Crcl1.Rayon
                    Coor3.Y = coor5st.Y + Vect.Y * Crcl2.Rayon / Crcl1.Rayon
                    Coor3.Z = Crcl2.Centre.Z
                    Drt2.Pt0 = Coor1
                    Drt2.Pt1 = Coor3
                End If
            Else
                ' Same parallel construction, stored in Coor1 and Coor3 so that it can compete
                ' with the crossing tangent below.
                If Math.Abs(Crcl1.Rayon - Crcl2.Rayon) < 0.0001 Then
                    Drt1.Pt0 = Crcl1.Centre.Coor
                    Drt1.Pt1 = Crcl2.Centre.Coor
                    Drt1.u0 = 0
                    Drt1.u1 = 1
                    Coor3 = ProjectPtDrt(Point1, Drt1)
                    Vect.X = Point1.X - Coor3.X
                    Vect.Y = Point1.Y - Coor3.Y
                    Vect.Longueur = Crcl1.Rayon
                    Coor1.X = Crcl1.Centre.X + Vect.X
                    Coor1.Y = Crcl1.Centre.Y + Vect.Y
                    Coor1.Z = Crcl1.Centre.Z
                    Coor3.X = Crcl2.Centre.X + Vect.X
                    Coor3.Y = Crcl2.Centre.Y + Vect.Y
                    Coor3.Z = Crcl2.Centre.Z
                Else
                    Vect = New Vecteur(Crcl1.Centre, Crcl2.Centre)
                    Vect.Longueur = Crcl2.Rayon * DistCrcl / (Crcl1.Rayon - Crcl2.Rayon)  'longueur = rayon*d2/d1
                    coor5st.X = Crcl2.Centre.X + Vect.X
                    coor5st.Y = Crcl2.Centre.Y + Vect.Y
                    coor5st.Z = Crcl2.Centre.Z
                    ' Outer tangent for separate circles, as in the overlapping case.
                    Cercl3.Vecteur.X = (coor5st.X + Crcl1.Centre.X) / 2
                    Cercl3.Vecteur.Y = (coor5st.Y + Crcl1.Centre.Y) / 2
                    Cercl3.Vecteur.Z = Crcl1.Centre.Z
                    Cercl3.Rayon = DistPP(coor5st, Cercl3.Centre.Coor)
                    Coor1 = Intersect2Cercles(Cercl3, Crcl1, Point1)
                    Vect = New Vecteur(coor5st, Coor1)
                    Coor3.X = coor5st.X + Vect.X * Crcl2.Rayon / Crcl1.Rayon
                    Coor3.Y = coor5st.Y + Vect.Y * Crcl2.Rayon / Crcl1.Rayon
                    Coor3.Z = Crcl2.Centre.Z
                End If
                Vect = New Vecteur(Crcl1.Centre, Crcl2.Centre)                      ' créer le vecteur
                ' Coor2 is the inner homothety centre, r2*d/(r1+r2) back from C2 toward C1.
                ' Example: C1=(0,0), r1=2, C2=(6,0), r2=1 gives length 2, so Coor2=(4,0).
                Vect.Longueur = Crcl2.Rayon * DistCrcl / (Crcl1.Rayon + Crcl2.Rayon)  'longueur = rayon*d2/d1
                Coor2.X = Crcl2.Centre.X - Vect.X
                Coor2.Y = Crcl2.Centre.Y - Vect.Y
                Coor2.Z = Crcl2.Centre.Z
                Cercl3.Vecteur.X = (Coor2.X + Crcl1.Centre.X) / 2
                Cercl3.Vecteur.Y = (Coor2.Y + Crcl1.Centre.Y) / 2
                Cercl3.Vecteur.Z = Crcl2.Centre.Z
                Cercl3.Rayon = DistPP(Coor2, Cercl3.Centre.Coor)
                coor4 = Intersect2Cercles(Cercl3, Crcl1, Point1)
                Vect = New Vecteur(Coor2, coor4)
                ' Subtracting applies the ratio -r2/r1, so coor5st lands on Crcl2 on the opposite
                ' side of Coor2 from coor4.
                coor5st.X = Coor2.X - Vect.X * Crcl2.Rayon / Crcl1.Rayon
                coor5st.Y = Coor2.Y - Vect.Y * Crcl2.Rayon / Crcl1.Rayon
                coor5st.Z = Crcl2.Centre.Z
                ' Keeps the tangent whose endpoints are closer to the clicks in total: Point1 to
                ' the Crcl1 point plus point2 to the Crcl2 point.
                If DistPP(Point1, Coor1) + DistPP(point2, Coor3) < DistPP(Point1, coor4) + DistPP(point2, coor5st) Then
                    Drt2.Pt0 = Coor1
                    Drt2.Pt1 = Coor3
                Else
                    Drt2.Pt0 = coor4
                    Drt2.Pt1 = coor5st
                End If
            End If
            Drt2 = Démonter(Drt2, Dess1.Matrice, Nothing)
        End If
        Return Drt2
    End Function

    Public Function DrtTangCrcl(PTg As Coordonnées, Pcl As Coordonnées, Crcl As Cercle, Dess1 As Dessin) As Droite
        Dim V1 As Vecteur                                        'vecteur
        Dim Cr1 As Cercle                                        'cercle
        Dim Drt1 As Droite                                           'droite
        PTg = Déplace(PTg, Dess1.Matrice, Nothing)
        Pcl = Déplace(Pcl, Dess1.Matrice, Nothing)
        Crcl = Monter(Crcl, Dess1.Matrice, Nothing)
        V1 = New Vecteur(PTg, Crcl.Centre.Coor)                       ' créer le vecteur
        Cr1 = New Cercle(0, 2 * Math.PI)                                                     ' créer le cercle
        ' A point inside or on the circle has no tangent. An invisible default line is returned
        ' without Démonter.
        If DistPP(PTg, Crcl.Centre.Coor) <= Crcl.Rayon Then
            Drt1 = New Droite(0, 1)
            Drt1.Visible = False
        Else
            ' Cr1 is centred halfway between PTg and the centre, with half their distance as
            ' radius. Example: PTg=(0,0), centre (10,0), Rayon 6 gives Cr1 centre (5,0), radius 5.
            ' It meets Crcl at (6.4,±4.8); Pcl picks one of them.
            Cr1.Vecteur.X = (PTg.X + V1.X / 2)
            Cr1.Vecteur.Y = (PTg.Y + V1.Y / 2)
            Cr1.Vecteur.Z = Crcl.Centre.Z
            Cr1.Rayon = V1.Longueur / 2
            Drt1 = New Droite(0, 1)
            Drt1.Pt0 = Intersect2Cercles(Cr1, Crcl, Pcl)
            Drt1.Pt1 = PTg
            Drt1 = Démonter(Drt1, Dess1.Matrice, Nothing)
        End If
        Return Drt1
    End Function
    ''' <summary>
    ''' The radius is the distance from Pt to Drt, so the circle touches Drt. Pt and Drt are used as
    ''' given, with no Monter or Démonter. Dess1.Matrice is copied into Crcl.Matrice instead.
    ''' </summary>
    Public Function CercleTangentDroiteCentre(Drt As Droite, Pt As Point3D, Dess1 As Dessin) As Cercle
        Dim Crcl As New Cercle(0, 2 * Math.PI)
        For i = 0 To 2
            For J = 0 To 2
                Crcl.Matrice(i, J) = Dess1.Matrice(i, J)
            Next
        Next
        Crcl.Vecteur = New Vecteur(Pt.X, Pt.Y, Pt.Z)
        Crcl.Rayon = DistPD(Pt.Coor, Drt)
        Return Crcl

    End Function
    Public Function CercleTangent2droites(Drt1 As Droite, Pcl1 As Coordonnées, Drt2 As Droite, Pcl2 As Coordonnées, Ray As Double, Ds1 As Dessin) As Cercle
        Dim Crcl As Cercle, Drt1Dcl As Droite, Drt2Dcl As Droite
        Dim coor1 As Coordonnées, coor2 As Coordonnées, Vect1 As Vecteur, Vct2 As Vecteur
        Dim coor3 As Coordonnées
        Drt1 = Monter(Drt1, Ds1.Matrice, Nothing)
        Drt2 = Monter(Drt2, Ds1.Matrice, Nothing)
        Pcl1 = Déplace(Pcl1, Ds1.Matrice, Nothing)
        Pcl2 = Déplace(Pcl2, Ds1.Matrice, Nothing)
        Crcl = New Cercle(0, 2 * Math.PI)
        Drt1Dcl = New Droite(0, 1)
        Drt2Dcl = New Droite(0, 1)
        ' Each line is shifted by Ray toward the other line's click. The shift runs from that
        ' click's projection on the line to the click. A click lying on the line gives a zero
        ' vector, which the setter leaves at zero, so that line is not shifted.
        coor1 = ProjectPtDrt(Pcl2, Drt1)                    'déterminer le projeté du point 2 sur la droite1
        coor2 = ProjectPtDrt(Pcl1, Drt2)                    'déterminer le projeté du point 1 sur la droite2
        Vect1 = New Vecteur(coor1, Pcl2)                   'construire le vecteur
        Vct2 = New Vecteur(coor2, Pcl1)
        Vect1.Longueur = Ray
        Vct2.Longueur = Ray
        ' Only X and Y of the endpoints are shifted.
        Drt1Dcl.Pt0.X = Drt1.Pt0.X + Vect1.X
        Drt1Dcl.Pt0.Y = Drt1.Pt0.Y + Vect1.Y
        Drt1Dcl.Pt1.X = Drt1.Pt1.X + Vect1.X
        Drt1Dcl.Pt1.Y = Drt1.Pt1.Y + Vect1.Y
        Drt1Dcl.u0 = 0
        Drt1Dcl.u1 = 1
        Drt2Dcl.Pt0.X = Drt2.Pt0.X + Vct2.X
        Drt2Dcl.Pt0.Y = Drt2.Pt0.Y + Vct2.Y
        Drt2Dcl.Pt1.X = Drt2.Pt1.X + Vct2.X
        Drt2Dcl.Pt1.Y = Drt2.Pt1.Y + Vct2.Y
        Drt2Dcl.u0 = 0
        Drt2Dcl.u1 = 1
        ' The shifted lines meet at the centre, which is Ray from both originals. Example: Drt1 is
        ' the X axis with Pcl1=(5,0), Drt2 is the Y axis with Pcl2=(0,5), Ray=2. The lines y=2 and
        ' x=2 meet at (2,2), and the radius is 2.
        coor3 = Intersect2droites(Drt1Dcl, Drt2Dcl, Pcl1)
        Crcl.Rayon = DistPD(coor3, Drt1)
        Crcl.Vecteur.X = coor3.X
        Crcl.Vecteur.Y = coor3.Y
        ' The centre's Z is taken from Ds1.Profondeur, not from the intersection.
        Crcl.Vecteur.Z = Ds1.Profondeur
        Crcl = Démonter(Crcl, Ds1.Matrice, Nothing)
        Return Crcl
    End Function
    Public Function CercleTangentdroiteCercle(Drt As Droite, DrtOù As Coordonnées, Crcl As Cercle, CrclOù As Coordonnées, Ray As Double, Ds1 As Dessin) As Cercle
        Dim Cr As Cercle
        Dim Cr1 As Cercle                                                        'cercle
        Dim Drt1 As Droite
        Dim Coor As Coordonnées, Vect1 As Vecteur
        Dim Coor1 As Coordonnées
        Dim s As Integer
        Drt = Monter(Drt, Ds1.Matrice, Nothing)
        Crcl = Monter(Crcl, Ds1.Matrice, Nothing)
        DrtOù = Déplace(DrtOù, Ds1.Matrice, Nothing)
        CrclOù = Déplace(CrclOù, Ds1.Matrice, Nothing)
        Cr = New Cercle(0, 2 * Math.PI)
        Drt1 = New Droite(0, 1)                                                         ' créer une nouvelle droite
        ' The line is shifted by Ray toward CrclOù, as in CercleTangent2droites.
        Coor = ProjectPtDrt(CrclOù, Drt)                                   'déterminer le projeté du point 2 sur la droite1
        Vect1 = New Vecteur(Coor, CrclOù)                                   'construire le vecteur
        Vect1.Longueur = Ray
        Drt1.Pt0.X = Drt.Pt0.X + Vect1.X
        Drt1.Pt0.Y = Drt.Pt0.Y + Vect1.Y
        Drt1.Pt1.X = Drt.Pt1.X + Vect1.X
        Drt1.Pt1.Y = Drt.Pt1.Y + Vect1.Y
        Cr1 = New Cercle(0, 2 * Math.PI)
        Cr1.Vecteur = New Vecteur(Crcl.Centre.Coor.X, Crcl.Centre.Coor.Y, Crcl.Centre.Coor.Z)
        ' s is +1 when DrtOù lies outside Crcl, -1 when inside, and 0 when exactly on it. Example:
        ' Rayon 5, Ray 2 and an outside click put the centre on a circle of radius 7; an inside
        ' click gives radius 3.
        s = Math.Sign(DistPP(DrtOù, Crcl.Centre.Coor) - Crcl.Rayon)
        Cr1.Rayon = Crcl.Rayon + Ray * s
        ' The centre must lie on the shifted line and on Cr1; DrtOù picks the intersection. The
        ' radius is measured back to the unshifted Drt.
        Coor1 = IntersectDroiteCercle(Drt1, Cr1, DrtOù)
        Cr.Rayon = DistPD(Coor1, Drt)
        Cr.Vecteur.X = Coor1.X
        Cr.Vecteur.Y = Coor1.Y
        Cr.Vecteur.Z = Coor1.Z
        Cr = Démonter(Cr, Ds1.Matrice, Nothing)
        Return Cr
    End Function
    Public Function CercleTangent2Cercles(Crcl1 As Cercle, Où1 As Coordonnées, Crcl2 As Cercle, Où2 As Coordonnées, Ray As Double, Ds1 As Dessin) As Cercle
        Dim Cr As Cercle                                                        'cercle
        Dim Cr1 As Cercle                                                        'cercle
        Dim Cr2 As Cercle                                                        'cercle
        Dim coor1 As Coordonnées, coor2 As Coordonnées
        Crcl1 = Monter(Crcl1, Ds1.Matrice, Nothing)
        Crcl2 = Monter(Crcl2, Ds1.Matrice, Nothing)
        Où1 = Déplace(Où1, Ds1.Matrice, Nothing)
        Où2 = Déplace(Où2, Ds1.Matrice, Nothing)
        Cr = New Cercle(0, 2 * Math.PI)
        Cr1 = New Cercle(0, 2 * Math.PI)
        Cr2 = New Cercle(0, 2 * Math.PI)
        Cr1.Vecteur = New Vecteur(Crcl1.Centre.X, Crcl1.Centre.Y, Crcl1.Centre.Z)
        Cr2.Vecteur = New Vecteur(Crcl2.Centre.X, Crcl2.Centre.Y, Crcl2.Centre.Z)
        ' Each circle grows by Ray if the other circle's click lies outside it and shrinks if
        ' inside. The centre of the result must lie on both grown or shrunk circles.
        Cr1.Rayon = Crcl1.Rayon + Ray * Math.Sign(DistPP(Où2, Crcl1.Centre.Coor) - Crcl1.Rayon)
        Cr2.Rayon = Crcl2.Rayon + Ray * Math.Sign(DistPP(Où1, Crcl2.Centre.Coor) - Crcl2.Rayon)
        ' A non-positive radius means no solution. The blank Cr is returned without Démonter.
        If Cr1.Rayon <= 0 Or Cr2.Rayon <= 0 Then Return Cr
        coor1 = Milieu(Où1, Où2)
        coor2 = Intersect2Cercles(Cr1, Cr2, coor1)
        ' An intersection identical to the midpoint hint is treated as no intersection.
        If (coor1.X = coor2.X And coor1.Y = coor2.Y And coor1.Z = coor2.Z) Then Return Cr
        Cr.Vecteur = New Vecteur(coor2.X, coor2.Y, coor2.Z)
        Cr.Rayon = Ray
        Cr = Démonter(Cr, Ds1.Matrice, Nothing)
        Return Cr
    End Function
    Public Function Milieu(Coor1 As Coordonnées, Coor2 As Coordonnées) As Coordonnées
        ' Example: (0,0,0) and (2,4,6) give (1,2,3).
        Milieu.X = (Coor1.X + Coor2.X) / 2
        Milieu.Y = (Coor1.Y + Coor2.Y) / 2
        Milieu.Z = (Coor1.Z + Coor2.Z) / 2
        Return Milieu
    End Function
    Public Function CercleTangent3droites(Drt1 As Droite, Où1 As Coordonnées, Drt2 As Droite, Où2 As Coordonnées, Drt3 As Droite, Où3 As Coordonnées, Ds1 As Dessin) As Cercle
        Dim Cr1 As Cercle
        Dim Drt4 As Droite
        Dim Drt5 As Droite
        Dim Coor1 As Coordonnées
        Drt1 = Monter(Drt1, Ds1.Matrice, Nothing)
        Drt2 = Monter(Drt2, Ds1.Matrice, Nothing)
        Drt3 = Monter(Drt3, Ds1.Matrice, Nothing)
        Où1 = Déplace(Où1, Ds1.Matrice, Nothing)
        Où2 = Déplace(Où2, Ds1.Matrice, Nothing)
        Où3 = Déplace(Où3, Ds1.Matrice, Nothing)
        Cr1 = New Cercle(0, 2 * Math.PI)
        ' A point equidistant from all three lines lies on both bisectors. The clicks choose which
        ' of each pair of bisectors is used.
        Drt4 = Bissectrice(Drt1, Où1, Drt2, Où2)
        Drt5 = Bissectrice(Drt2, Où2, Drt3, Où3)
        Coor1 = New Coordonnées
        Coor1 = Intersect2droites(Drt4, Drt5, Où2)
        ' Z comes from Ds1.Profondeur. The radius is then measured to Drt1 only.
        Cr1.Vecteur = New Vecteur(Coor1.X, Coor1.Y, Ds1.Profondeur)
        Cr1.Rayon = DistPD(Cr1.Centre.Coor, Drt1)
        Cr1 = Démonter(Cr1, Ds1.Matrice, Nothing)
        Return Cr1
    End Function
    Public Function Bissectrice(drt1 As Droite, Où1 As Coordonnées, Drt2 As Droite, Où2 As Coordonnées) As Droite
        Dim coor3 As Coordonnées                               'coordonnées d'un point d'intersection
        Dim Vect1 As Vecteur, Vct2 As Vecteur                                       ' créer des vecteurs
        Dim Drt3 As New Droite(0, 1)
        coor3 = Intersect2droites(drt1, Drt2, Où1)   'déterminer l'intersection de deux droites
        Vect1 = New Vecteur(coor3, Où1)                      'construire le vecteur 1
        Vct2 = New Vecteur(coor3, Où2)                      'construire le vecteur 2

        ' Equal lengths make the sum of the two vectors lie along the bisector. Example: (3,0,0)
        ' and (0,4,0) both become length 7, so Pt1=coor3+(7,7,0), at 45 degrees. If Où1 is the
        ' intersection, Vect1 stays zero, Vct2 is scaled to zero, and Pt1 equals Pt0.
        Vect1.Longueur = Vect1.Longueur + Vct2.Longueur
        Vct2.Longueur = Vect1.Longueur
        Drt3.Pt0 = coor3
        Drt3.Pt1.X = coor3.X + Vect1.X + Vct2.X
        Drt3.Pt1.Y = coor3.Y + Vect1.Y + Vct2.Y
        Drt3.Pt1.Z = coor3.Z + Vect1.Z + Vct2.Z
        Return Drt3
    End Function
    ''' <summary>
    ''' Thins a 1-based Collection of Coordonnées and its parallel Collection of orientation
    ''' Vecteur. It returns the kept points and replaces Orientation with the matching orientations.
    ''' Both collections must be non-empty. A single point comes out twice.
    ''' </summary>
    Public Function OptimisePoints(Nuage As Collection, Seuil As Double, ByRef Orientation As Collection) As Collection
        ' voir article 107 bis
        Dim PReduit As New Collection
        Dim Coor As Coordonnées, Coor1 As Coordonnées
        Dim Oct As Vecteur, Vct1 As Vecteur, NormOct As Vecteur
        Dim i As Integer, J As Integer
        Dim NRot As New Collection
        PReduit.Add(Nuage(1))                                'prendre le sommet 1
        NRot.Add(Orientation(1))                             'sauvegarder l'orientation

        i = 1
        Do
            Coor = CType(Nuage(i), Coordonnées)                              'coordonnées au sommet 1
            Oct = CType(Orientation(i), Vecteur)                               'vecteur d'orientation
            J = 1
            ' Scans forward from point i. It stops when the ProdVect of the orientation and the
            ' step vector exceeds Seuil, when the scan passes the end, or when the tested index
            ' minus one is a multiple of 100.
            Do
                If i + J < Nuage.Count Then
                    Coor1 = CType(Nuage(i + J), Coordonnées)                   'sommet suivant
                End If
                Vct1 = New Vecteur(Coor, Coor1)      ' et son vecteur
                NormOct = ProdVect(Oct, Vct1)
                J = J + 1
            Loop Until (i + J > Nuage.Count) Or NormOct.Longueur > Seuil Or 100 * Int((i + J - 2) / 100) = (i + J - 2)   'normal trop grand => point intéressant ; le cent points on stabilise
            ' After the loop, J is one past the last tested offset, so this brings it back to that
            ' point.
            If J > 1 Then J = J - 1                                                 'conserve le point avec une petite normale
            ' The last point is excluded here because it is always appended after the loop.
            ' Example: 250 points that never exceed Seuil keep indices 1, 101, 201 and 250.
            If (i + J < Nuage.Count And i + J < Orientation.Count) Then
                PReduit.Add(Nuage(i + J))
                NRot.Add(Orientation(i + J))
            End If

            ' J is at least 1, so i always advances.
            i = i + J
        Loop Until i >= Nuage.Count
        PReduit.Add(Nuage(Nuage.Count))                      'prendre le dernier point
        NRot.Add(Orientation(Orientation.Count))
        Orientation = NRot
        Return PReduit
    End Function

End Module
