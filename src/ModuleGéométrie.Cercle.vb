Option Strict Off
Option Explicit On

Partial Module ModuleGéométrie

    <Serializable()> Partial Public Structure Surface
#Region "Propriétés"
#End Region

#Region "Méthodes"
        ' -> Toutes les génératrices devront avoir le même découpage
        Public Function Valider() As Boolean
            ' Samples the surface into Trame. It needs at least two generators; with fewer it
            ' returns False and leaves Trame unchanged. Each U cross curve passes through one
            ' point per generator, in collection order.
            Dim Génératrices_U As New Collection
            Dim Ampleur_ As Integer
            Dim Découpage_ As Integer
            If Me.Génératrices.Count < 2 Then GoTo fin
            ' Generators are late bound under Option Strict Off. Each item must expose Intervalles
            ' and PointU, and a missing member fails only at run time. The finest generator sets
            ' the U subdivision.
            For Each Gén In Me.Génératrices
                If Gén.Intervalles > Découpage_ Then Découpage_ = Gén.Intervalles
            Next
            Dim DU As Double = 1 + 0.5 / Découpage_
            ' The half-step margin lets accumulated rounding still reach U = 1. With Découpage_ =
            ' 4, U runs 0, 0.25, 0.5, 0.75, 1, giving Découpage_ + 1 cross curves, one per
            ' first-index row of Trame.
            For U = 0 To DU Step 1 / Découpage_
                Dim GénU As New CourbeLT(New Collection)
                For Each Gén In Génératrices
                    GénU.Lieu.Add(Gén.PointU(U), , , )
                Next
                GénU.Tangenter()
                GénU.Valider()
                ' The most finely divided cross curve sets the V resolution, so every row of Trame
                ' gets Ampleur_ + 1 points.
                If GénU.Intervalles > Ampleur_ Then Ampleur_ = GénU.Intervalles
                Génératrices_U.Add(GénU)
            Next
            ReDim Me.Trame(Découpage_, Ampleur_)
            Dim V As Double
            For U = 0 To Génératrices_U.Count - 1
                For I = 0 To Ampleur_
                    V = I / Ampleur_
                    ' Collection indexes from 1, hence U + 1.
                    Me.Trame(U, I) = Génératrices_U(U + 1).PointU(V)
                Next I
            Next U
            Valider = True
            Exit Function
fin:
            Valider = False
        End Function
        Default Public ReadOnly Property IsoU(u As Double) As CourbeLT
            Get
                Dim Iso As New CourbeLT(New Collection)
                For I = 1 To Génératrices.Count
                    Iso.Lieu.Add(Génératrices(I).PointU(u), , , )
                Next
                Iso.Tangenter()
                Iso.Valider()
                Iso.Style = StyleMixte
                Iso.Visible = True
                Return Iso
            End Get
        End Property


        Public ReadOnly Property IsoV(v As Double) As CourbeLT
            Get
                Dim Sur As New Surface(New Collection)
                ' Needs a filled Trame. Conversion to Integer rounds half to even: UBound 8 gives
                ' 4 U-isos at u = 0, 1/3, 2/3, 1, and UBound 9 also gives 4. The temporary
                ' surface's generators are these U-isos, so its IsoU at v runs across U.
                Dim NU As Integer = Math.Abs(UBound(Trame, 1)) / 2
                If NU < 2 Then NU = 2
                Dim U_ As Double
                For I = 1 To NU
                    U_ = (I - 1) / (NU - 1)
                    Sur.Génératrices.Add(IsoU(U_))
                Next I
                Return Sur.IsoU(v)
            End Get
        End Property

        Public ReadOnly Property UVPoint(Pt As Coordonnées) As Collection
            Get
                Dim Distance_, Umin, Vmin As Double
                ' The search is exhaustive over grid nodes, so accuracy is one grid step. If no
                ' node lies nearer than 1e7, u and v stay 0. Item 1 is u and item 2 is v, both in
                ' 0..1.
                Distance_ = 1.0E+07
                UVPoint = New Collection
                Dim D As Double
                For U = 0 To UBound(Trame, 1)
                    For V = 0 To UBound(Trame, 2)
                        D = DistPP(Pt, Trame(U, V))
                        If D < Distance_ Then
                            Distance_ = D
                            Umin = U / UBound(Trame, 1)
                            Vmin = V / UBound(Trame, 2)
                        End If
                    Next V
                Next U
                UVPoint.Add(Umin)
                UVPoint.Add(Vmin)
            End Get
        End Property

        Public ReadOnly Property PointUV(u As Double, v As Double) As Coordonnées
            Get
                ' Rebuilt from the generators on each call, not read from Trame. It does not need
                ' Valider, but it builds a cross curve every time.
                PointUV = IsoU(u).PointU(v)
            End Get
        End Property
        Public Property Couleur As Color
            Get
                ' Only the iso colour is returned; the setter writes both colours.
                Return CouleurIsos
            End Get
            Set(value As Color)
                CouleurContours = value
                CouleurIsos = value
            End Set
        End Property
#End Region
    End Structure

    <Serializable()> Public Structure Cercle

#Region "Propriétés"
        ''' <remarks>
        ''' Les points du cercle en plannification
        ''' </remarks>
        Public Points As Collection
        ''' <remarks>
        ''' Rayon du cercle
        ''' </remarks>
        Public Rayon As Double
        ''' <remarks>
        ''' Origine du cercle en radians
        ''' </remarks>
        Public Alpha0 As Double
        ''' <remarks>
        ''' Extremité du cercle en radians
        ''' </remarks>
        Public Alpha1 As Double
        ''' <remarks>
        ''' Matrice de passage LOCAL -> GLOBAL
        ''' </remarks>
        Public Matrice(,) As Double
        ''' <remarks>
        ''' Vecteur de déplacement du coin LOCAL vers le coin GLOBAL
        ''' </remarks>
        Public Vecteur As Vecteur
        ''' <remarks>
        ''' Visibilité du cercle
        ''' </remarks>
        Public Visible As Boolean
        ''' <remarks>
        ''' Couleur du cercle
        ''' </remarks>
        Public Couleur As Color
        ''' <remarks>
        ''' Epaisseur du cercle
        ''' </remarks>
        Public Largeur As Single
        ''' <remarks>
        ''' Style de trait du cercle
        ''' </remarks>
        Public Style() As Single
        ''' <remarks>
        ''' Lien avec l'élément le génarant ou à une génératrice
        ''' Le signe donne ka position
        ''' Le code de l'élément le générant
        ''' </remarks>
        Public Lien As Long

#End Region

#Region "Création"
        ''' <summary>
        ''' Crée un Cercle de rayon 0, entre Ori, Ext
        ''' </summary>
        Public Sub New(Ori As Double, Ext As Double)
            ' Rayon stays 0 and Points stays Nothing, so Valider does nothing until Rayon is set.
            Alpha0 = Ori : Alpha1 = Ext
            ReDim Matrice(2, 2)
            Matrice(0, 0) = 1 : Matrice(1, 1) = 1 : Matrice(2, 2) = 1
            Vecteur = New Vecteur(0, 0, 0)
            Visible = False
            Couleur = CouleurParDéfaut
            Largeur = 1
            Style = StyleContinu
        End Sub
        ''' <summary>
        ''' Crée un Cercle perpendiculaire à la droite Drt et passant par Pt
        ''' </summary>
        ''' <param name="Drt">Droite support</param>
        ''' <param name="Pt">Point appartenant au cercle</param>
        ''' <remarks>Il faut Drt.Pt  et Pt Distincts
        ''' Le rayon du cercle est Drt.Pt0 -> Pt
        ''' </remarks>
        Public Sub New(Drt As Droite, Pt As Point3D, Optional Ray As Double = 0)
            Dim C As Coordonnées
            Dim Vcr As New Vecteur(Drt.Pt0, Drt.Pt1)
            Dim V0, V1 As Vecteur
            Vcr.Longueur = 1
            ' Picks a helper axis along a coordinate where the axis direction is not dominant, so
            ' the cross product below stays well away from zero. Ties fall to the X helper, which
            ' is still not parallel to the axis.
            If Math.Abs(Vcr.X) > Math.Abs(Vcr.Y) And Math.Abs(Vcr.X) > Math.Abs(Vcr.Z) Then
                V0 = New Vecteur(0, 1, 0)
            ElseIf Math.Abs(Vcr.Y) > Math.Abs(Vcr.X) And Math.Abs(Vcr.Y) > Math.Abs(Vcr.Z) Then
                V0 = New Vecteur(0, 0, 1)
            Else
                V0 = New Vecteur(1, 0, 0)
            End If
            ' V1 is the axis crossed with the helper, then normalised. V0 = V1 × axis is then unit
            ' length and orthogonal to both. The rows of Matrice are local X, local Y and the axis
            ' as local Z, so the circle lies in the plane normal to Drt.
            V1 = ProdVect(Vcr, V0)
            V1.Longueur = 1
            V0 = ProdVect(V1, Vcr)
            ReDim Matrice(2, 2)
            Matrice(0, 0) = V1.X : Matrice(0, 1) = V1.Y : Matrice(0, 2) = V1.Z
            Matrice(1, 0) = V0.X : Matrice(1, 1) = V0.Y : Matrice(1, 2) = V0.Z
            Matrice(2, 0) = Vcr.X : Matrice(2, 1) = Vcr.Y : Matrice(2, 2) = Vcr.Z
            ' Ray = 0 means the radius is the distance from Pt to the line. With a given Ray the
            ' centre is still the foot of Pt on Drt, so the circle need not pass through Pt.
            If Ray = 0 Then
                Rayon = DistPD(Pt.Coor, Drt)
            Else : Rayon = Ray : End If
            Alpha0 = 0
            Alpha1 = 2 * Math.PI
            C = ProjectPtDrt(Pt.Coor, Drt)
            Vecteur.X = C.X : Vecteur.Y = C.Y : Vecteur.Z = C.Z
            Valider(36)
            Me.Visible = True
            Couleur = CouleurParDéfaut
            Largeur = 1
            Style = StyleContinu
        End Sub
        Public Sub New(Pt1 As Point3D, Pt2 As Point3D, Pt3 As Point3D)
            Dim Pm1, Pm2 As Coordonnées
            Pm1.X = (Pt1.X + Pt2.X) / 2
            Pm1.Y = (Pt1.Y + Pt2.Y) / 2
            Pm1.Z = (Pt1.Z + Pt2.Z) / 2
            Pm2.X = (Pt1.X + Pt3.X) / 2
            Pm2.Y = (Pt1.Y + Pt3.Y) / 2
            Pm2.Z = (Pt1.Z + Pt3.Z) / 2
            Dim V1 As New Vecteur(Pt1, Pt2)
            Dim V2 As New Vecteur(Pt1, Pt3)
            ' On either failure below, Rayon is 0 and the other fields keep their defaults, so
            ' Matrice and Points stay Nothing.
            If V1.Longueur = 0 Or V2.Longueur = 0 Then
                MsgBox("Il faut 3 points distincts ", MsgBoxStyle.Information, "ATTENTION")
                Rayon = 0
                Exit Sub
            End If

            Dim Plan1 As New Plan(Pm1, V1)
            Dim Plan2 As New Plan(Pm2, V2)
            Dim Plan3 As New Plan(Pt1.Coor, Pt2.Coor, Pt3.Coor)
            ' The centre is where the perpendicular bisector planes of Pt1Pt2 and Pt1Pt3 meet the
            ' plane of the three points. Angles are measured in Plan3's frame.
            Dim PtC As Point3D = Int3Pl(Plan1, Plan2, Plan3)
            If PtC.Visible = False Then
                MsgBox("Points alignés", MsgBoxStyle.Information, "ATTENTION")
                Rayon = 0
                Exit Sub
            End If
            Vecteur.X = PtC.X : Vecteur.Y = PtC.Y : Vecteur.Z = PtC.Z
            Matrice = Plan3.Matrice
            Rayon = DistPP(PtC.Coor, Pt2.Coor)
            Alpha0 = 0
            Alpha1 = 2 * Math.PI
            Valider(36)
            Me.Visible = False
            Couleur = CouleurParDéfaut
            Largeur = 1
            Style = StyleContinu
        End Sub

        ''' <summary>
        ''' Valide le cercle en plannification
        ''' </summary>
        ''' <remarks>Np est le nombre de points par 2π sauf ≥ Rayon * 10</remarks>
        Public Sub Valider(Optional Np As Integer = 36)
            Dim dA As Double = Pi / Np
            ' With Rayon 0, Points is left as it was.
            If Rayon = 0 Then Exit Sub
            ' Equal ends mean a full turn. A span that exceeds one turn by more than 1e-6 loses a
            ' turn. An arc lying wholly beyond ±2π is then shifted back by one turn.
            If Alpha1 = Alpha0 Then Alpha1 = Alpha0 + 2 * Math.PI
            If Alpha1 - Alpha0 > 2 * Math.PI + 1 / 1000000 Then
                Alpha1 -= 2 * Math.PI
            ElseIf Alpha0 - Alpha1 > 2 * Math.PI + 1 / 1000000 Then
                Alpha0 -= 2 * Math.PI
            End If
            If Alpha0 > 2 * Math.PI And Alpha1 > 2 * Math.PI Then
                Alpha0 -= 2 * Math.PI
                Alpha1 -= 2 * Math.PI
            ElseIf Alpha0 < -2 * Math.PI And Alpha1 < -2 * Math.PI Then
                Alpha0 += 2 * Math.PI
                Alpha1 += 2 * Math.PI
            Else
            End If
            ' The step count comes from the radius. Rayon 50 gives 2·ln 500 ≈ 12.4, stored as 12,
            ' so dA = π/12 and a full circle gets 24 intervals. Larger circles get only
            ' logarithmically more points.
            Np = 2 * Math.Log(Rayon * 10)
            dA = Pi / Np
            ' An arc shorter than two steps gets two intervals, so it is drawn and its Intervalles
            ' is at least 1, which Surface.Valider needs.
            If Math.Abs(Alpha1 - Alpha0) < 2 * dA Then dA = Math.Abs(Alpha1 - Alpha0) / 2
            ' Shrinks the step so the span holds a whole number of intervals. Int rounds toward
            ' minus infinity, so a reversed span gets one interval more when the quotient is not
            ' whole: −2.5 gives −3 intervals, while +2.5 gives 2. The quotient's sign cancels out,
            ' hence the negation on the next line.
            dA = (Alpha1 - Alpha0) / Int((Alpha1 - Alpha0) / dA)
            If Alpha0 > Alpha1 Then dA = -dA
            Points = New Collection
            Dim Pt As Coordonnées
            ' Stopping half a step early keeps floating-point drift from adding a point at or just
            ' past Alpha1. The exact end is added after the loop.
            For Alpha = Alpha0 To (Alpha1 - dA / 2) Step dA
                Pt.X = Rayon * Math.Cos(Alpha)
                Pt.Y = Rayon * Math.Sin(Alpha)
                Pt.Z = 0
                Pt = Déplace(Pt, Matrice, Vecteur)
                Points.Add(Pt)
            Next
            Pt.X = Rayon * Math.Cos((Alpha1))
            Pt.Y = Rayon * Math.Sin((Alpha1))
            Pt.Z = 0
            Pt = Déplace(Pt, Matrice, Vecteur)
            Points.Add(Pt)
        End Sub
#End Region

#Region "Get"
        ''' <remarks>
        ''' Da base du cercle
        ''' </remarks>
        Public ReadOnly Property Intervalles() As Integer
            Get
                ' Integer conversion rounds half to even: 25 points give 12, 24 points give 11.5 →
                ' 12, and 2 points give 0.
                Return (Points.Count - 1) / 2
            End Get
        End Property

        ''' <remarks>
        ''' Le plan du cercle
        ''' </remarks>
        Public ReadOnly Property Plan() As Plan
            Get
                Dim V As New Vecteur(Matrice(2, 0), Matrice(2, 1), Matrice(2, 2))
                Dim Pt As New Point3D(Vecteur.X, Vecteur.Y, Vecteur.Z)
                Plan = New Plan(Pt.Coor, V)
                Exit Property
            End Get
        End Property
        ''' <remarks>
        ''' Le centre du cercle  marqué en noir avec visibilité = vrai
        ''' </remarks>
        Public ReadOnly Property Centre() As Point3D
            Get
                Centre = New Point3D(Vecteur.X, Vecteur.Y, Vecteur.Z)
                Centre.Couleur = Color.Black
                Centre.Visible = True
                Exit Property
            End Get
        End Property

        ''' <remarks>
        ''' L'angle de l'Alpha d'un point du cercle (en radians)
        ''' </remarks>
        Default Public ReadOnly Property AlphaPoint(Pt As Coordonnées) As Double
            Get
                Dim Pth As Coordonnées
                Dim R As Double
                Pth = Replace(Pt, Matrice, Vecteur)
                R = Math.Sqrt(Pth.X ^ 2 + Pth.Y ^ 2)
                ' Acos plus the sign of local Y gives an angle in [−π, π]. A point on the axis
                ' gives 0.
                If R <> 0 Then
                    AlphaPoint = Math.Acos(Pth.X / R)
                    If Pth.Y < 0 Then AlphaPoint = -AlphaPoint
                Else
                    AlphaPoint = 0
                End If
                Dim AlphaInitial As Double = AlphaPoint
                ' Shifts by whole turns toward the arc: for the arc 3π/2..5π/2, a raw angle of 0
                ' becomes 2π. A point in the gap ends above both ends and gets its raw angle back:
                ' for the arc 0..π/2, a point at π returns π.
                While AlphaPoint > Alpha0 And AlphaPoint > Alpha1
                    AlphaPoint = AlphaPoint - 2 * Math.PI
                End While
                While AlphaPoint < Alpha0 And AlphaPoint < Alpha1
                    AlphaPoint = AlphaPoint + 2 * Math.PI
                End While
                If AlphaPoint > Alpha0 And AlphaPoint > Alpha1 Then AlphaPoint = AlphaInitial
                Exit Property
            End Get
        End Property

        ''' <remarks>
        '''Le Point correspondant à l'angle Alpha
        ''' </remarks>
        Public ReadOnly Property PointAlpha(Alpha As Double) As Coordonnées
            Get
                PointAlpha.X = Rayon * Math.Cos(Alpha)
                PointAlpha.Y = Rayon * Math.Sin(Alpha)
                PointAlpha.Z = 0
                PointAlpha = Déplace(PointAlpha, Matrice, Vecteur)
                Exit Property
            End Get
        End Property
        ''' <remarks>
        ''' Le vecteur tangent au cercle correspondant à l'angle Alpha
        ''' Un Vecteur tangent est orienté vers l'origine
        ''' </remarks>
        Public ReadOnly Property TangenteAlpha(Alpha As Double) As Vecteur
            Get
                Dim N, U1, Ux As Vecteur
                Dim Ng As Coordonnées
                ' The radial direction crossed with local Z, then negated, gives (−sin, cos, 0),
                ' the direction of increasing Alpha. Only Matrice is applied, because a direction
                ' is not moved by the centre offset.
                N = New Vecteur(Math.Cos(Alpha), Math.Sin(Alpha), 0)
                U1 = New Vecteur(0, 0, 1)
                Ux = ProdVect(N, U1)
                Ng.X = Ux.X : Ng.Y = Ux.Y : Ng.Z = Ux.Z
                Ng = Déplace(Ng, Matrice)
                TangenteAlpha.X = -Ng.X : TangenteAlpha.Y = -Ng.Y : TangenteAlpha.Z = -Ng.Z
                Exit Property
            End Get
        End Property
        ''' <remarks>
        ''' La longeur de l'arc de cercle
        ''' </remarks>
        Public ReadOnly Property Longueur() As Double
            Get
                ' Rayon 10 over π/2 gives 15.708. The absolute value keeps reversed arcs positive.
                Return Math.Abs(Rayon * (Alpha1 - Alpha0))
            End Get
        End Property
        ''' <summary>
        ''' Le Point en entrant sa Coordonnées U dans le paramétrage du cercle
        ''' </summary>
        ''' <value>Donne la position 0 -> 1 (longeur / Longueur)</value>
        ''' <returns>Le point correspondant</returns>
        Public ReadOnly Property PointU(u As Double) As Coordonnées
            Get
                ' u maps linearly to the angle, so u = 0 is Alpha0 and u = 1 is Alpha1, even when
                ' Alpha0 > Alpha1. Values of u outside 0..1 continue round the circle.
                Dim Alpha As Double = Alpha0 + (Alpha1 - Alpha0) * u
                Return PointAlpha(Alpha)
            End Get
        End Property
        ''' <remarks>
        ''' Le point projeté de Pt sur le Cercle (point le plus proche de Pt)
        ''' La fonction suppose que Pt appartient au plan du cercle
        ''' </remarks>
        Public ReadOnly Property ProjPoint(Pt As Coordonnées) As Coordonnées
            Get
                Dim Pth As Coordonnées
                Dim V As Vecteur
                ' The local Z part is dropped, then the in-plane radial vector is scaled to Rayon.
                ' Arc limits are not checked, so the result may lie outside Alpha0..Alpha1.
                Pth = Replace(Pt, Matrice, Vecteur)
                V = New Vecteur(Pth.X, Pth.Y, 0) : V.Longueur = Rayon
                Pth = New Coordonnées(V.X, V.Y, V.Z)
                Return Déplace(Pth, Matrice, Vecteur)
            End Get
        End Property

        ''' <remarks>
        ''' Le cercle parallèle à "Le" cercle dans la direction par rapport à Pt
        ''' </remarks>
        Public ReadOnly Property Parallèle(Distance As Double, Où As Coordonnées, Dess1 As Dessin) As Cercle
            Get
                ' S is +1 when Où is outside the circle (the radius grows), −1 inside (it
                ' shrinks), and 0 on the circle (the radius is unchanged).
                Dim S As Integer = Math.Sign(DistPP(Où, Centre.Coor) - Rayon)
                Parallèle = New Cercle(Alpha0, Alpha1)
                ' Arrays are reference types, so both circles share this Matrice array; an
                ' in-place change to one shows in the other.
                Parallèle.Matrice = Matrice
                Parallèle.Rayon = Rayon + Distance * S
                Parallèle.Vecteur = Vecteur
                Parallèle.Couleur = Couleur : Parallèle.Largeur = Largeur
                Parallèle.Style = Style
                Parallèle.Visible = True
                Parallèle.Valider()
                Exit Property
            End Get
        End Property

        ''' <remarks>
        ''' Le Cercle déplacé par Matrice transformation puis par Vecteur (rotation / Repère)
        ''' </remarks>
        Public ReadOnly Property MontageRapide(Mat(,) As Double, Optional Vect As Vecteur = Nothing) As Cercle
            Get
                Dim D As Coordonnées
                MontageRapide = New Cercle(Alpha0, Alpha1)
                ProdMat(MontageRapide.Matrice, Matrice, Mat)
                If Déterminant(MontageRapide.Matrice) < 0 Then
                    ' A negative determinant means a mirror, which would leave a left-handed
                    ' frame. Negating both angles and the local Y row keeps every point in place,
                    ' since R cos(−a)·X + R sin(−a)·(−Y) equals R cos a·X + R sin a·Y. It also
                    ' makes the determinant positive again.
                    MontageRapide.Alpha0 = -MontageRapide.Alpha0
                    MontageRapide.Alpha1 = -MontageRapide.Alpha1
                    MontageRapide.Matrice(1, 0) = -MontageRapide.Matrice(1, 0)
                    MontageRapide.Matrice(1, 1) = -MontageRapide.Matrice(1, 1)
                    MontageRapide.Matrice(1, 2) = -MontageRapide.Matrice(1, 2)
                End If
                ' The centre is moved as a point by Mat and then Vect. Rayon is copied unchanged.
                D = New Coordonnées(Me.Vecteur.X, Me.Vecteur.Y, Me.Vecteur.Z)
                D = Déplace(D, Mat, Vect)
                MontageRapide.Vecteur = New Vecteur(D.X, D.Y, D.Z)
                MontageRapide.Rayon = Rayon
                ' Same angle normalisation as Valider, but with a 1e-3 tolerance.
                If MontageRapide.Alpha1 = MontageRapide.Alpha0 Then MontageRapide.Alpha1 = MontageRapide.Alpha0 + 2 * Math.PI
                If MontageRapide.Alpha1 - MontageRapide.Alpha0 > 2 * Math.PI + 1 / 1000 Then
                    MontageRapide.Alpha1 = MontageRapide.Alpha1 - 2 * Math.PI
                ElseIf MontageRapide.Alpha0 - MontageRapide.Alpha1 > 2 * Math.PI + 1 / 1000 Then
                    MontageRapide.Alpha0 = MontageRapide.Alpha0 - 2 * Math.PI
                Else
                End If

                If MontageRapide.Alpha0 > 2 * Math.PI And MontageRapide.Alpha1 > 2 * Math.PI Then
                    MontageRapide.Alpha0 = MontageRapide.Alpha0 - 2 * Math.PI
                    MontageRapide.Alpha1 = MontageRapide.Alpha1 - 2 * Math.PI
                ElseIf MontageRapide.Alpha0 < -2 * Math.PI And MontageRapide.Alpha1 < -2 * Math.PI Then
                    MontageRapide.Alpha0 = MontageRapide.Alpha0 + 2 * Math.PI
                    MontageRapide.Alpha1 = MontageRapide.Alpha1 + 2 * Math.PI
                Else
                End If
                ' Only two points are stored, not a full sampling, so Intervalles on the result
                ' reads 0.
                MontageRapide.Points = New Collection
                MontageRapide.Points.Add(MontageRapide.PointAlpha(MontageRapide.Alpha0))
                MontageRapide.Points.Add(MontageRapide.PointAlpha(MontageRapide.Alpha0 + Math.PI / 2))
                Exit Property
            End Get
        End Property
#End Region

#Region "Méthodes"


        ''' <summary>
        ''' Le cercle est tronqué par le point Limite, Reste désigne la partie à conserver
        ''' </summary>
        ''' <param name="Limite">Le point choisi comme limite du cerlce à pointer</param>
        ''' <param name="Où">Le point qui détermine la partie du cercle à conserver</param>
        ''' <param name="Reste">Si le coté est à -1, Si false on garde le coté + 1</param>
        ''' <remarks>Un point est considéré inclus</remarks>
        Public Sub limiter(Limite As Coordonnées, Où As Coordonnées, Reste As Boolean)
            Dim Al, Ao As Double
            ' Both angles are brought toward the current arc by AlphaPoint. With Reste True, the
            ' end on the Où side moves to Al, dropping the part that holds Où. With False, the
            ' other end moves, so that part is kept. The first matching branch wins.
            Al = AlphaPoint(Limite) : Ao = AlphaPoint(Où)
            If Reste Then
                If Al > Alpha0 And Al < Ao Then
                    Alpha1 = Al
                ElseIf Al < Alpha0 And Al > Ao Then
                    Alpha1 = Al
                ElseIf Al < Alpha1 And Al > Ao Then
                    Alpha0 = Al
                ElseIf Al > Alpha1 And Al < Ao Then
                    Alpha0 = Al
                Else
                End If
            Else
                If Al > Alpha0 And Al < Ao Then
                    Alpha0 = Al
                ElseIf Al < Alpha0 And Al > Ao Then
                    Alpha0 = Al
                ElseIf Al < Alpha1 And Al > Ao Then
                    Alpha1 = Al
                ElseIf Al > Alpha1 And Al < Ao Then
                    Alpha1 = Al
                Else
                End If
            End If
            ' If Al still lies beyond both ends, the end nearer to Limite moves to Al. It is
            ' shifted by a turn when needed, so the arc grows in its own direction instead of
            ' reversing.
            If Al > Alpha0 And Al > Alpha1 Or Al < Alpha0 And Al < Alpha1 Then
                If DistPP(PointAlpha(Alpha0), Limite) < DistPP(PointAlpha(Alpha1), Limite) Then
                    If Alpha1 > Alpha0 Then
                        If Al < Alpha0 Then Alpha0 = Al Else Alpha0 = Al - 2 * Math.PI
                    Else
                        If Al > Alpha0 Then Alpha0 = Al Else Alpha0 = Al + 2 * Math.PI
                    End If
                ElseIf Alpha1 > Alpha0 Then
                    If Al > Alpha1 Then Alpha1 = Al Else Alpha1 = Al + 2 * Math.PI
                Else
                    If Al < Alpha1 Then Alpha1 = Al Else Alpha1 = Al - 2 * Math.PI
                End If
            End If
            ' Resamples Points for the new ends.
            Valider()
        End Sub
#End Region

        ''' <summary>
        ''' Cercle en version retenue Micô i.e:
        ''' L'angle est constant avec possibilité de reliquat
        ''' Attention dans ce cas on choisi le plus grand nombre d'Iso Micô qui n'excèdent pas Ppp
        ''' </summary>
        Public ReadOnly Property MiCô() As CourbeLT
            Get
                Dim Locus_, LocusT_ As New Collection
                ' Half the density of Valider: Rayon 50 gives ln 500 ≈ 6.2 → 6, a 30° step. A span
                ' under four steps is split into four, so a quarter turn becomes four 22.5° steps.
                Dim Nppp As Integer = Math.Log(Rayon * 10)
                Dim Alpha_ = Math.PI / Nppp
                Alpha_ = (Me.Alpha1 - Me.Alpha0) / Int((Me.Alpha1 - Me.Alpha0) / Alpha_)
                If Math.Abs(Me.Alpha1 - Me.Alpha0) / Alpha_ < 4 Then Alpha_ = Math.Abs(Me.Alpha1 - Me.Alpha0) / 4
                If Alpha0 > Alpha1 Then Alpha_ = -Alpha_
                ' Points and tangents are sampled together. The exact end is added after stopping
                ' half a step early.
                For Iso = Alpha0 To Alpha1 - Alpha_ / 2 Step Alpha_
                    Locus_.Add(PointAlpha(Iso))
                    LocusT_.Add(TangenteAlpha(Iso))
                Next
                Locus_.Add(PointAlpha(Alpha1))
                LocusT_.Add(TangenteAlpha(Alpha1))
                MiCô = New CourbeLT(Locus_, LocusT_)
                MiCô.Largeur = Largeur : MiCô.Style = Style : MiCô.Lien = Lien
                MiCô.Visible = True
            End Get
        End Property
    End Structure

    Partial Public Structure Déplacement
#Region "Propriétés"
        '''<remarks>
        '''Le nom de la transformation
        ''' </remarks>
        Public Nom As String
        ''' <remarks>
        ''' Si déplacement relatif Rel = Vrai sinon Faux
        '''</remarks>
        Public Typ As String
#End Region

#Region "Creation"
        ''' <summary>
        ''' Crée une matrice d'échelle par "Homothétie" et par rapport à "Centre"
        ''' </summary>
        '''<param name="Homothétie">Le rapport d'échelle</param>
        ''' <param name="Centre">Centre de la translattion</param>
        Public Sub New(Homothétie As Double, Centre As Coordonnées)
            Matrice = New Double(2, 2) {} : Matrice(0, 0) = Homothétie
            Matrice(1, 1) = Homothétie : Matrice(2, 2) = Homothétie
            ' Vecteur = Centre − k·Centre keeps Centre fixed. With k = 2 and Centre (1, 0, 0),
            ' Vecteur is (−1, 0, 0) and 2·1 − 1 = 1.
            Vecteur = New Vecteur(Centre.X - Centre.X * Homothétie, Centre.Y - Centre.Y * Homothétie, Centre.Z - Centre.Z * Homothétie)
        End Sub

        ''' <summary>
        ''' Crée une matrice de rotation par rapport à l'axe défini par "Drt" d'angle Angle
        ''' </summary>
        ''' <param name="Drt">Droite support (axe de rotation)</param>
        ''' <param name="Angle">Angle de rotation</param>
        Public Sub New(Drt As Droite, Angle As Double)
            Dim R1(,), R2(,), M1(,), M2(,) As Double, U1, U0 As Vecteur, V As Coordonnées
            ReDim M1(2, 2), M2(2, 2), Matrice(2, 2)
            Vecteur = New Vecteur
            Dim Vr As New Vecteur(Drt.Pt0, Drt.Pt1)
            Vr.Longueur = 1
            ' Same axis frame as the circle built around a line: local Z is the axis.
            If Math.Abs(Vr.X) > Math.Abs(Vr.Y) And Math.Abs(Vr.X) > Math.Abs(Vr.Z) Then
                U0 = New Vecteur(0, 1, 0)
            ElseIf Math.Abs(Vr.Y) > Math.Abs(Vr.X) And Math.Abs(Vr.Y) > Math.Abs(Vr.Z) Then
                U0 = New Vecteur(0, 0, 1)
            Else
                U0 = New Vecteur(1, 0, 0)
            End If
            U1 = ProdVect(Vr, U0)
            U1.Longueur = 1
            U0 = ProdVect(U1, Vr)
            ReDim R1(2, 2)
            R1(0, 0) = U1.X : R1(0, 1) = U1.Y : R1(0, 2) = U1.Z
            R1(1, 0) = U0.X : R1(1, 1) = U0.Y : R1(1, 2) = U0.Z
            R1(2, 0) = Vr.X : R1(2, 1) = Vr.Y : R1(2, 2) = Vr.Z
            ReDim R2(2, 2)
            R2(0, 0) = Math.Cos(Angle) : R2(0, 1) = -Math.Sin(Angle)
            R2(1, 0) = Math.Sin(Angle) : R2(1, 1) = Math.Cos(Angle)
            R2(2, 2) = 1
            ' The rotation about local Z (R2) is conjugated by the axis frame R1.
            Inverse(R1, M1) : ProdMat(M2, M1, R2) : ProdMat(Matrice, M2, R1)
            V = New Coordonnées(Drt.Pt0.X, Drt.Pt0.Y, Drt.Pt0.Z)
            ' Row-vector convention: Vecteur = Pt0 − Pt0·Matrice, so Drt.Pt0 maps to itself.
            Vecteur.X = V.X * Matrice(0, 0) + V.Y * Matrice(1, 0) + V.Z * Matrice(2, 0)
            Vecteur.X = V.X - Vecteur.X
            Vecteur.Y = V.X * Matrice(0, 1) + V.Y * Matrice(1, 1) + V.Z * Matrice(2, 1)
            Vecteur.Y = V.Y - Vecteur.Y
            Vecteur.Z = V.X * Matrice(0, 2) + V.Y * Matrice(1, 2) + V.Z * Matrice(2, 2)
            Vecteur.Z = V.Z - Vecteur.Z
        End Sub

        ''' <summary>
        ''' Crée une matrice de projection orthogonale sur le plan "Pln"
        ''' </summary>
        ''' <param name="Pln">Plan de projection orthogonale</param>
        Public Sub New(Pln As Plan)
            ' Without a plane matrix, Matrice stays Nothing and Vecteur keeps its default.
            If Pln.Matrice Is Nothing Then Exit Sub
            Dim R(2, 2), M1(,) As Double, V0, V1 As Coordonnées
            ' Copied because row 2 is negated below; Pln.Matrice is left as passed.
            For I = 0 To 2
                For J = 0 To 2
                    R(I, J) = Pln.Matrice(I, J)
                Next
            Next
            ReDim M1(2, 2) : Inverse(R, M1)
            R(2, 0) = -R(2, 0) : R(2, 1) = -R(2, 1) : R(2, 2) = -R(2, 2)
            ProdMat(Matrice, M1, R)
            V0 = New Coordonnées(Pln.Décalage.X, Pln.Décalage.Y, Pln.Décalage.Z)
            ' Vecteur runs from the image of Décalage back to Décalage, which keeps Pln.Décalage
            ' in place.
            V1 = Déplace(V0, Matrice, New Vecteur(0, 0, 0))
            Vecteur = New Vecteur(V1, V0)
        End Sub

        ''' <summary>
        ''' Crée une matrice combinaison qui transforme Plan1 en Plan2 SANS Extension
        ''' </summary>
        ''' <param name="Plan1">Le plan d'origine</param>
        ''' <param name="Plan2">Le plan Destination</param>
        Public Sub New(Plan1 As Plan, Plan2 As Plan)
            Dim C0, C1 As Coordonnées
            Dim M1(,) As Double
            ReDim M1(2, 2)
            Inverse(Plan1.Matrice, M1)
            ProdMat(Matrice, M1, Plan2.Matrice)
            C0 = New Coordonnées(Plan1.Décalage.X, Plan1.Décalage.Y, Plan1.Décalage.Z)
            ' Vecteur takes Plan1's transformed origin onto Plan2's origin.
            C1 = Déplace(C0, Matrice, New Vecteur(0, 0, 0))
            C0 = New Coordonnées(Plan2.Décalage.X, Plan2.Décalage.Y, Plan2.Décalage.Z)
            Vecteur = New Vecteur(C1, C0)
        End Sub

#End Region
    End Structure

End Module
