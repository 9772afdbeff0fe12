' Extends two geometry structures with curve operations and a surface constructor. A CourbeLT
' keeps its nodes in Lieu and, for each segment between consecutive nodes, a start tangent in
' Tangentes0 and an end tangent in Tangentes1. Each segment is evaluated as a cubic in a local t
' from 0 to 1, and the whole curve is addressed by a global parameter U from 0 to 1 split evenly
' across segments. Trimming, reversal and offsetting rebuild these three collections together, and
' the trimming and building paths then call Valider. Surface only stores generator curves and
' drawing settings.
Imports System.Math

Partial Module ModuleGéométrie


    ''' <summary>
    ''' Structure CourbeLT
    ''' <para>Objet composite graphique/numérique mémorisée sous la forme
    ''' de paramètres mathématiques et d'informations graphiques</para>
    ''' </summary>
    Partial Public Structure CourbeLT

        ''' <summary>
        ''' Renvoie le lieu des points d'ordonnée '' U '' constante dans le plan '' Pln ''
        ''' </summary>
        Public ReadOnly Property Uplan(ByVal Pln As Plan) As Collection
            Get
                Dim mAx, mAy, mAz, mBx, mBy, mBz, mPx, mPy, mPz, mD2x, mD2y, mD2z As Double
                Dim C As New Collection
                Dim Sol As New Collection
                Dim t As Double
                Dim J As Integer
                ' Segment J joins Lieu(J) to Lieu(J + 1), so Lieu needs one more entry than
                ' Tangentes0.
                For J = 1 To Tangentes0.Count
                    ' Per axis the segment is p(t) = A t³ + B t² + T0 t + P0. At t = 0 it gives
                    ' Lieu(J), and at t = 1 it gives A + B + T0 + P0 = Lieu(J + 1), with slope T1
                    ' at that end.
                    mAx = (Tangentes0(J).x + Tangentes1(J).x) + 2 * Lieu(J).x - 2 * Lieu(J + 1).x
                    mBx = Lieu(J + 1).x - (mAx + Tangentes0(J).x + Lieu(J).x)
                    mPx = Tangentes0(J).x
                    mD2x = Lieu(J).x
                    mAy = (Tangentes0(J).y + Tangentes1(J).y) + 2 * Lieu(J).y - 2 * Lieu(J + 1).y
                    mBy = Lieu(J + 1).y - (mAy + Tangentes0(J).y + Lieu(J).y)
                    mPy = Tangentes0(J).y
                    mD2y = Lieu(J).y
                    mAz = (Tangentes0(J).z + Tangentes1(J).z) + 2 * Lieu(J).z - 2 * Lieu(J + 1).z
                    mBz = Lieu(J + 1).z - (mAz + Tangentes0(J).z + Lieu(J).z)
                    mPz = Tangentes0(J).z
                    mD2z = Lieu(J).z
                    ' Substituting the cubic into the plane equation a x + b y + c z = D gives one
                    ' scalar cubic in t, whose roots are this segment's crossings with the plane.
                    Dim pT3 As Double = Pln.a * mAx + Pln.b * mAy + Pln.c * mAz
                    Dim pT2 As Double = Pln.a * mBx + Pln.b * mBy + Pln.c * mBz
                    Dim pT1 As Double = Pln.a * mPx + Pln.b * mPy + Pln.c * mPz
                    Dim pT0 As Double = Pln.a * mD2x + Pln.b * mD2y + Pln.c * mD2z - Pln.D
                    C = RacineDegré3(pT3, pT2, pT1, pT0)
                    For Each t In C
                        ' Only roots inside the segment count. A crossing exactly on a node passes
                        ' both as t = 1 of one segment and as t = 0 of the next.
                        If t >= 0 And t <= 1 Then
                            ' Local t is mapped to the global parameter: with 4 segments, J = 3
                            ' and t = 0.5 give (2 + 0.5) / 4 = 0.625.
                            Sol.Add((J - 1 + t) / Tangentes0.Count)
                        End If
                    Next
                Next
                ' The collection is empty when the plane meets no segment.
                Return Sol
            End Get
        End Property

        ''' <summary>
        ''' Détermine la longueur totale de la courbe
        ''' </summary>
        Public ReadOnly Property Longueur() As Double
            Get
                Dim mL As Double = 0
                If Points.Count > 0 Then
                    Dim J As Integer
                    ' Sums straight distances between consecutive entries of Points, so the length
                    ' depends on how densely Points samples the curve; with zero or one point it
                    ' stays 0.
                    For J = 1 To Points.Count - 1
                        mL += DistPP(Points(J), Points(J + 1))
                    Next
                End If
                Return mL
            End Get
        End Property

        ''' <summary>
        ''' Méthode renvoyant une CourbeLT parallèle à la courbe d'origine,
        ''' prenant en compte sa position par rapport au plan de l'écran
        ''' </summary>
        Public ReadOnly Property Parallèle(ByVal Distance As Double, _
            ByVal Où As Coordonnées, ByVal Dess1 As Dessin) As CourbeLT
            Get
                ' Z is the third column of the drawing's matrix; offsets are taken perpendicular
                ' to both the tangent and Z.
                Dim Z As New Vecteur(Dess1.Matrice(0, 2), Dess1.Matrice(1, 2), Dess1.Matrice(2, 2))
                Dim Pas As Double
                Dim CLR As CourbeLT
                Dim CL0, CL1 As New CourbeLT(New Collection)
                Dim Pts0, Pts1, Tgs0, Tgs1 As New Collection
                ' There are ten samples per segment: with 5 nodes, Pas = 0.25 / 10 = 0.025 and U
                ' takes 41 values.
                Pas = 1 / (Lieu.Count - 1)
                Pas /= 10
                Dim U As Double
                Dim Tg, N As Vecteur
                Dim M, m0, m1 As Coordonnées
                ' The bound 1 + Pas / 2 lets U reach 1 despite rounding in the repeated additions.
                For U = 0 To 1 + Pas / 2 Step Pas
                    M = Me(U)
                    Tg = TangenteU(U)
                    Tgs0.Add(Tg)
                    Tgs1.Add(Tg)
                    ' N is rescaled to Distance, and each sample is pushed by N on one side and by
                    ' -N on the other, giving two candidate curves.
                    N = ProdVect(Tg, Z)
                    N.Longueur = Distance
                    m0 = New Coordonnées(M.X + N.X, M.Y + N.Y, M.Z + N.Z)
                    Pts0.Add(m0)
                    m1 = New Coordonnées(M.X - N.X, M.Y - N.Y, M.Z - N.Z)
                    Pts1.Add(m1)
                Next
                ' Both point lists go through OptimisePoints with their tangent lists before the
                ' curves are built.
                Pts0 = OptimisePoints(Pts0, 0.5, Tgs0)
                Pts1 = OptimisePoints(Pts1, 0.5, Tgs1)
                CL0 = New CourbeLT(Pts0, Tgs0)
                CL1 = New CourbeLT(Pts1, Tgs1)
                ' The side closer to Où wins; on a tie, the curve built with -N is returned.
                If DistPtElément(Où, CL0) < DistPtElément(Où, CL1) Then
                    CLR = CL0
                Else
                    CLR = CL1
                End If
                ' The result copies colour, width and style and is made visible, whereas the
                ' constructor leaves it invisible.
                CLR.Couleur = Me.Couleur
                CLR.Largeur = Largeur
                CLR.Style = Style
                CLR.Visible = True
                Return CLR
            End Get
        End Property

        ''' <summary>
        ''' Cuts the curve at Limite and keeps the part after it, reversing the curve first when
        ''' needed: with Reste true the side containing Où is dropped, with Reste false it is kept.
        ''' </summary>
        Public Sub limiter(ByVal Limite As Coordonnées, ByVal Où As Coordonnées, ByVal Reste As Boolean)
            Dim L, P, Pas As Double, J As Integer
            Dim Nlieu, NTng0, NTng1 As New Collection
            L = Upoint(Limite)
            P = Upoint(Où)
            Pas = 1 / (Lieu.Count - 1)
            Dim mPt As New Coordonnées
            Dim mTg0 As New Vecteur
            Dim mTg1 As New Vecteur
            ' A limit at or beyond either end leaves the curve unchanged.
            If L > 0 And L < 1 Then
                ' And binds tighter than Or, so this reads (P > L and Reste) or (P < L and not
                ' Reste); after SensInverse both parameters are recomputed on the reversed curve.
                If P > L And Reste Or P < L And Not Reste Then
                    SensInverse()
                    L = Upoint(Limite)
                    P = Upoint(Où)
                End If
                J = Int(L / Pas) + 1
                ' The segment containing L starts at node Int(L / Pas) + 1. With 5 nodes, Pas =
                ' 0.25 and L = 0.6 give node 3, so nodes 3 to 5 and the tangents of segments 3 and
                ' 4 are kept.
                For J = Int(L / Pas) + 1 To Lieu.Count - 1
                    Nlieu.Add(Lieu(J))
                    NTng0.Add(Tangentes0(J))
                    NTng1.Add(Tangentes1(J))
                Next
                Nlieu.Add(Lieu(Lieu.Count))
                ' The first kept node is replaced by the point at L, so the new curve starts
                ' exactly at the cut.
                mPt = Me(L)
                Nlieu.Remove(1)
                Nlieu.Add(mPt, , 1)
                mTg0 = TangenteU(L)
                ' Both tangents of the shortened first segment are rescaled to the chord from the
                ' cut point to the next node. The end tangent keeps the direction of the old end
                ' tangent.
                mTg0.Longueur = DistPP(Nlieu(1), Nlieu(2))
                mTg1 = New Vecteur(NTng1(1).x, NTng1(1).y, NTng1(1).z)
                mTg1.Longueur = DistPP(Nlieu(1), Nlieu(2))
                NTng0.Remove(1)
                NTng0.Add(New Coordonnées(mTg0.X, mTg0.Y, mTg0.Z), , 1)
                NTng1.Remove(1)
                NTng1.Add(New Coordonnées(mTg1.X, mTg1.Y, mTg1.Z), , 1)
                ' The three collections are swapped in together before Valider runs.
                Lieu = Nlieu
                Tangentes0 = NTng0
                Tangentes1 = NTng1
                Valider()
            End If
        End Sub

        ''' <summary>
        ''' Nodes and Points are read backwards. A segment walked the other way starts where it used
        ''' to end, so the new start tangents are the old end tangents negated, and vice versa.
        ''' </summary>
        Public Sub SensInverse()
            Dim Nlieu, NTng0, NTng1, NPts As New Collection
            Dim P As Coordonnées
            Dim J As Integer
            For J = Lieu.Count To 1 Step -1
                Nlieu.Add(Lieu(J))
            Next
            For J = Tangentes0.Count To 1 Step -1
                P = CType(Tangentes1(J), Coordonnées)
                P.X = -P.X
                P.Y = -P.Y
                P.Z = -P.Z
                NTng0.Add(P)
            Next
            For J = Tangentes1.Count To 1 Step -1
                P = CType(Tangentes0(J), Coordonnées)
                P.X = -P.X
                P.Y = -P.Y
                P.Z = -P.Z
                NTng1.Add(P)
            Next
            For J = Points.Count To 1 Step -1
                NPts.Add(Points(J))
            Next

            Lieu = Nlieu
            Tangentes0 = NTng0
            Tangentes1 = NTng1
            Points = NPts
        End Sub

        ''' <summary>
        ''' Suite itself becomes Lieu, and Tangenter computes the tangents from Nothing before
        ''' Valider. The curve starts invisible, with the default colour and width 1.
        ''' </summary>
        Public Sub New(ByVal Suite As Collection)
            Style = StyleContinu
            Couleur = CouleurParDéfaut
            CouleurTg = Color.Black
            Largeur = 1
            Lieu = Suite
            Tangentes0 = New Collection
            Tangentes1 = New Collection
            Visible = False
            Tangenter(Nothing)
            Valider()
        End Sub

        ''' <summary>
        ''' Works like the previous constructor, but hands the given tangents Tgs to Tangenter.
        ''' </summary>
        Public Sub New(ByVal Pts As Collection, ByVal Tgs As Collection)
            Style = StyleContinu
            Couleur = CouleurParDéfaut
            CouleurTg = Color.Black
            Largeur = 1
            Lieu = Pts
            Tangentes0 = New Collection
            Tangentes1 = New Collection
            Visible = False
            Tangenter(Tgs)
            Valider()
        End Sub

        ''' <summary>
        ''' CLT is Object, so its members are resolved at run time. Nodes and both tangent lists go
        ''' into new collections, so later Add or Remove calls here leave the source's collections
        ''' alone.
        ''' </summary>
        Public Sub New(ByVal CLT As Object)
            Dim Crd As Coordonnées
            Lieu = New Collection()
            For Each Crd In CLT.Lieu
                Lieu.Add(Crd)
            Next
            Tangentes0 = New Collection()
            For Each Crd In CLT.Tangentes0
                Tangentes0.Add(Crd)
            Next
            Tangentes1 = New Collection()
            For Each Crd In CLT.Tangentes1
                Tangentes1.Add(Crd)
            Next
            Valider()
            ' Colour is reset to the default, while tangent colour, style, width and visibility
            ' come from CLT.
            Couleur = CouleurParDéfaut
            CouleurTg = CLT.CouleurTg
            Style = CLT.Style
            Largeur = CLT.Largeur
            Visible = CLT.Visible
        End Sub

        ''' <summary>
        ''' Construction d'une spirale infinie (ou hélice) engendrée par la 
        ''' translation de rotation accompagnée d'un axe '' Drt '' et d'un point '' Crd ''
        ''' , le pas de la translation étant '' Pas '' , le nombre de spires '' Spires ''
        ''' </summary>
        ''' <param name="Drt">Droite support du déplacement du point '' Crd ''</param>
        ''' <param name="Crd">Nappe de points</param>
        ''' <param name="Pas">Résultant du déplacement du point '' Crd '' au cours d'une rotation complète</param>
        ''' <param name="Spires">Nombre d'études angulaires successives</param>
        ''' <remarks>Spires peut être fractionnaire ou négatif</remarks>
        Public Sub New(ByVal Drt As Droite, ByVal Crd As Coordonnées, ByVal Pas As Double, ByVal Spires As Double)
            ' Each step rotates by PI / 6 about Drt, so twelve steps make a turn. Adding Pas / 12
            ' along the unit direction of Drt makes those twelve steps advance by Pas along the
            ' axis.
            Dim Mv As New Déplacement(Drt, PI / 6)
            With Drt
                Mv.Vecteur.X += (Pas / 12) * (.Pt1.X - .Pt0.X) / Drt.Longueur
                Mv.Vecteur.Y += (Pas / 12) * (.Pt1.Y - .Pt0.Y) / Drt.Longueur
                Mv.Vecteur.Z += (Pas / 12) * (.Pt1.Z - .Pt0.Z) / Drt.Longueur
            End With
            Lieu = New Collection
            Lieu.Add(Crd)
            Dim jAngle As Double
            ' One step runs per twelfth of a turn: Spires = 2 gives 24 steps and 25 nodes. Any
            ' Spires below 1/12, negative ones included, runs no step and leaves Crd as the only
            ' node.
            For jAngle = PI / 6 To 2 * PI * Spires Step PI / 6
                ' Each new node is the previous one moved by the same rotation and translation.
                Crd = Déplace(Crd, Mv.Matrice, Mv.Vecteur)
                Lieu.Add(Crd)
            Next
            Tangenter(Nothing)
            Valider()
            Style = StyleContinu
            Couleur = CouleurParDéfaut
            ' Unlike the other constructors, the tangent colour here is the default colour rather
            ' than black.
            CouleurTg = CouleurParDéfaut
            Largeur = 1
        End Sub

    End Structure

    ''' <summary>
    ''' Structure Surface
    ''' <para>Objet composite graphique/numérique mémorisée sous la forme
    ''' de paramètres mathématiques et d'informations graphiques</para>
    ''' </summary>
    Partial Public Structure Surface

        ''' <summary>
        ''' Collection de courbes contenant les génératrices
        ''' </summary>
        Public Génératrices As Collection

        ''' <summary>
        ''' Tableau à deux dimensions de Coordonnées pour le calcul des points de contour et isos
        ''' </summary>
        Public Trame(,) As Coordonnées

        ''' <summary>
        ''' Colours for contour lines and isolines.
        ''' </summary>
        Public CouleurContours, CouleurIsos As Color

        ''' <summary>
        ''' Dash patterns as Single arrays; the constructor sets both to StyleContinu.
        ''' </summary>
        Public StyleContours() As Single
        Public StyleIsos() As Single

        Public Largeur As Single

        ''' <summary>
        ''' Détermine la visibilité de la surface
        ''' </summary>
        Public Visible As Boolean

        ''' <summary>
        ''' Géné is kept by reference as the generator collection. Trame and Visible keep their
        ''' default values.
        ''' </summary>
        Public Sub New(ByVal Géné As Collection)
            Génératrices = Géné
            CouleurContours = Color.Black
            CouleurIsos = Color.Black
            StyleContours = StyleContinu
            StyleIsos = StyleContinu
            Largeur = 1
        End Sub

    End Structure

End Module
