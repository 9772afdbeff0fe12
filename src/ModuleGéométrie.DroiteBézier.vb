' Geometry primitives for the drawing: a plane stored as an orthonormal frame with a Cartesian
' equation, a parametric line whose drawn part is the parameter range u0..u1 between Pt0 (u = 0)
' and Pt1 (u = 1), three axis-parallel construction lines through a point, and a Bézier curve
' whose control points in Réseau are sampled into the polyline Lieu. Plan supplies the
' coefficients and right-hand side that Droite.Uplan and Udroite intersect against. Bézier leans
' on Droite for its projections: Upoint and ProjPoint walk consecutive sample points as short
' Droite segments and keep the nearest foot. Bézier members reading Lieu need Valider to have run,
' which the point-list constructor does.
#Region "Imports"

Imports System.Math
Imports System.Drawing.Drawing2D

#End Region

Partial Module ModuleGéométrie

   Partial Public Structure Plan
#Region "Membres propres au plan"
      ''' <summary>
      ''' a, b and c are the third row of Matrice, the unit normal set up by the constructor; with
      ''' no matrix (an invisible plane) all three read 0.
      ''' </summary>
      Public ReadOnly Property a As Double
         Get
            If Matrice Is Nothing Then Return 0
            Return Matrice(2, 0)
         End Get
      End Property
      Public ReadOnly Property b As Double
         Get
            If Matrice Is Nothing Then Return 0
            Return Matrice(2, 1)
         End Get
      End Property
      Public ReadOnly Property c As Double
         Get
            If Matrice Is Nothing Then Return 0
            Return Matrice(2, 2)
         End Get
      End Property
      ''' <summary>
      ''' Right-hand side of the plane equation a·x + b·y + c·z = D, obtained as the normal dotted
      ''' with the plane's origin Décalage; e.g. normal (0,0,1) through (5,2,3) gives D = 3.
      ''' </summary>
      Public ReadOnly Property D As Double
         Get
            If Matrice Is Nothing Then Return 0
            Return Matrice(2, 0) * Décalage.X + Matrice(2, 1) * Décalage.Y + Matrice(2, 2) * Décalage.Z
         End Get
      End Property

#End Region
#Region "Constructeur"
      ''' <summary>
      ''' Builds an orthonormal frame from three points: row 0 is the unit direction Pt1→Pt2, row 2
      ''' the unit normal (Pt1Pt2 × Pt1Pt3), and row 1 is normal × row 0, lying in the plane at
      ''' right angles to row 0; Pt1 becomes the origin.
      ''' </summary>
      Sub New(ByVal Pt1 As Coordonnées, ByVal Pt2 As Coordonnées, ByVal Pt3 As Coordonnées)
         Dim Vct1 As Vecteur
         Dim Vct2 As Vecteur
         Dim Vct3 As Vecteur

         Vct1 = New Vecteur(Pt1, Pt2)
         Vct2 = New Vecteur(Pt1, Pt3)
         Vct3 = ProdVect(Vct1, Vct2)
         Vct3.Longueur = 1
         Vct1.Longueur = 1
         ' Recomputing Vct2 from the two unit vectors makes it perpendicular to Vct1 even when Pt3
         ' is not, so the three rows stay mutually orthogonal.
         Vct2 = ProdVect(Vct3, Vct1)

         ' Coincident or collinear points give a zero-length vector; the plane is then left
         ' invisible with Matrice unset, which is why the coefficient properties test for Nothing.
         If Vct1.Longueur = 0 Or Vct2.Longueur = 0 Or Vct3.Longueur = 0 Then
            Visible = False
            Exit Sub
         End If

         ReDim Me.Matrice(2, 2)
         Me.Matrice(0, 0) = Vct1.X
         Me.Matrice(0, 1) = Vct1.Y
         Me.Matrice(0, 2) = Vct1.Z
         Me.Matrice(1, 0) = Vct2.X
         Me.Matrice(1, 1) = Vct2.Y
         Me.Matrice(1, 2) = Vct2.Z
         Me.Matrice(2, 0) = Vct3.X
         Me.Matrice(2, 1) = Vct3.Y
         Me.Matrice(2, 2) = Vct3.Z
         Me.Décalage.X = Pt1.X
         Me.Décalage.Y = Pt1.Y
         Me.Décalage.Z = Pt1.Z
         Me.Couleur = CouleurPlan
         Me.Visible = True
      End Sub
#End Region
   End Structure

   '==================
   ' Structure Droite 
   '==================
   <Serializable()>
   Structure Droite
      ''' <summary>
      ''' The line runs through Pt0 and Pt1; u0 and u1 bound its drawn part in that parameter, so u0
      ''' = 0, u1 = 1 is exactly the segment Pt0–Pt1.
      ''' </summary>
      Public Pt0, Pt1 As Coordonnées
      Public u0, u1 As Double
      Public Couleur As Color
      Public Style() As Single
      Public Largeur As Single
      Public Visible As Boolean
      Public Lien As Int64

      Public ReadOnly Property Intervalles As Integer
         Get
            Return 1
         End Get
      End Property

      Public ReadOnly Property Origine As Point3D
         Get
            Return New Point3D(0, 0, 0) With {.X = u0 * (Pt1.X - Pt0.X) + Pt0.X,
                                              .Y = u0 * (Pt1.Y - Pt0.Y) + Pt0.Y,
                                              .Z = u0 * (Pt1.Z - Pt0.Z) + Pt0.Z}
         End Get
      End Property

      Public ReadOnly Property Extrémité As Point3D
         Get
            Return New Point3D(0, 0, 0) With {.X = u1 * (Pt1.X - Pt0.X) + Pt0.X,
                                              .Y = u1 * (Pt1.Y - Pt0.Y) + Pt0.Y,
                                              .Z = u1 * (Pt1.Z - Pt0.Z) + Pt0.Z}
         End Get
      End Property

      ''' <summary>
      ''' Linear interpolation Pt0 + u·(Pt1 − Pt0), valid for any u including values outside 0..1;
      ''' e.g. Pt0 (0,0,0), Pt1 (2,0,0), u = 0.5 gives (1,0,0).
      ''' </summary>
      Default Public ReadOnly Property PointU(ByVal u As Double) As Coordonnées
         Get
            With Pt1
               PointU.X = u * (.X - Pt0.X) + Pt0.X
               PointU.Y = u * (.Y - Pt0.Y) + Pt0.Y
               PointU.Z = u * (.Z - Pt0.Z) + Pt0.Z
            End With
         End Get
      End Property

      Public ReadOnly Property Upoint(ByVal Crd As Coordonnées) As Double

         Get
            Dim Vct1 As New Vecteur(Pt0, Pt1)
            Dim Vct2 As New Vecteur(Pt0, Crd)

            ' Orthogonal projection parameter (Pt0Pt1 · Pt0Crd) / |Pt0Pt1|²; e.g. Pt0 (0,0,0), Pt1
            ' (2,0,0), Crd (3,1,0) gives 6 / 4 = 1.5, a foot beyond Pt1.
            Return ProdScal(Vct1, Vct2) / Math.Pow(Vct1.Longueur, 2)
         End Get
      End Property

      Public ReadOnly Property ProjPoint(ByVal Pt As Coordonnées) As Coordonnées
         Get
            ' When an exception is caught the message is shown and the getter ends without Return,
            ' so the caller gets a default Coordonnées.
            Try
               Return PointU(Upoint(Pt))
            Catch
               MessageErreur("Erreur 38-A0135, aucun point de projection n'a été déterminé.")
            End Try
         End Get
      End Property

      Public ReadOnly Property Parallèle(ByVal Distance As Double, ByVal Où As Coordonnées, ByVal dess1 As Dessin) As Droite
         Get
            ' The copy keeps this line's u0 and u1, so the same parameter range is drawn on the
            ' offset line.
            Dim DrtPar As New Droite(Me.u0, Me.u1)
            Dim Vct1 As New Vecteur(Me.Pt0, Me.Pt1)
            Dim Vct2 As New Vecteur(Me.Pt0, Où)
            Dim Vct3 As Vecteur
            '----------------------------------------------- Calcul du vecteur orthogonal à la droite du cadre
            Vct3 = ProdVect(Vct1, Vct2)
            ' Vct3 is normal to the plane holding the line and Où; crossing it back with the line
            ' direction gives a vector perpendicular to the line on the same side as Où, so the
            ' copy is shifted toward Où by Distance.
            Vct2 = ProdVect(Vct3, Vct1)
            Vct2.Longueur = Distance
            With Me.Pt0
               DrtPar.Pt0.X = .X + Vct2.X : DrtPar.Pt0.Y = .Y + Vct2.Y : DrtPar.Pt0.Z = .Z + Vct2.Z
            End With
            With Me.Pt1
               DrtPar.Pt1.X = .X + Vct2.X : DrtPar.Pt1.Y = .Y + Vct2.Y : DrtPar.Pt1.Z = .Z + Vct2.Z
            End With
            DrtPar.Visible = True
            DrtPar.Couleur = CouleurParDéfaut
            DrtPar.Style = StyleContinu
            DrtPar.Largeur = EpaisseurTraitFin

            Return DrtPar

         End Get
      End Property

      ''' <summary>
      ''' Cuts the line at the foot of Limite, and where Où projects decides the side: with Reste
      ''' True the side holding Où is dropped, with Reste False it is kept. E.g. Limite at u = 0.4
      ''' and Où at 0.2: Reste True gives u0 = 0.4, Reste False gives u1 = 0.4.
      ''' </summary>
      Public Sub limiter(Limite As Coordonnées, Où As Coordonnées, Reste As Boolean)
         Dim Ori As Double = Me.Upoint(Limite)
         Dim Uw As Double = Me.Upoint(Où)

         If Reste Then
            If Uw < Ori Then Me.u0 = Ori Else Me.u1 = Ori
         Else
            If Uw < Ori Then Me.u1 = Ori Else Me.u0 = Ori
         End If
         ' Both ends are read before Pt0 or Pt1 is overwritten, since Extrémité is computed from
         ' the current Pt0 and Pt1; the kept range then becomes the new Pt0–Pt1 with u reset to
         ' 0..1.
         Dim Coord0 As Coordonnées
         Dim Coord1 As Coordonnées
         Coord0 = Me.Origine.Coor
         Coord1 = Me.Extrémité.Coor
         Me.Pt0 = Coord0
         Me.Pt1 = Coord1
         Me.u0 = 0
         Me.u1 = 1

      End Sub

      ''' <summary>
      ''' Sets only the parameter range; both points sit at the origin and the line stays invisible
      ''' until the caller fills Pt0 and Pt1.
      ''' </summary>
      Public Sub New(ByVal Ori As Double, ByVal Ext As Double)
         Pt0 = New Coordonnées(0, 0, 0)
         Pt1 = New Coordonnées(0, 0, 0)
         u0 = Ori
         u1 = Ext
         Couleur = CouleurParDéfaut
         Style = StyleContinu
         Largeur = 1
         Visible = False
      End Sub

      ''' <summary>
      ''' Solves a·x + b·y + c·z = D for X = Pt0 + u·(Pt1 − Pt0), giving u = (D − n·Pt0) / (n·(Pt1 −
      ''' Pt0)); e.g. Pt0 (0,0,0), Pt1 (0,0,2) and plane z = 1 give (1 − 0) / 2 = 0.5. A line
      ''' parallel to the plane, or an invisible plane whose coefficients are all 0, returns −1.
      ''' </summary>
      Public ReadOnly Property Uplan(ByVal Pln As Plan) As Double
         Get

            'Calcul du paramètre u de l'intersection avec le plan tracé dans la vue
            Dim Vct1 As New Vecteur(Pt0.X, Pt0.Y, Pt0.Z)
            Dim Vct2 As New Vecteur(Me.Pt0, Me.Pt1)
            Dim Vct3 As New Vecteur(Pln.a, Pln.b, Pln.c)
            Dim TCdr As Double

            TCdr = ProdScal(Vct3, Vct2)
            If TCdr = 0 Then
               Return -1
            Else
               Return (Pln.D - ProdScal(Vct3, Vct1)) / TCdr
            End If
         End Get
      End Property

      ''' <summary>
      ''' Distance between Pt0 and Pt1, regardless of u0 and u1.
      ''' </summary>
      Public ReadOnly Property Longueur As Double
         Get
            Return DistPP(Me.Pt0, Me.Pt1)
         End Get
      End Property

      ''' <summary>
      ''' Uses the same intersection formula as Uplan, u = (Pln.D − n·Pt0) / (n·d), with n = Drt ×
      ''' (this × Drt), which is perpendicular to Drt, and the Plan built from Drt.Pt0 and n.
      ''' </summary>
      Public ReadOnly Property Udroite(ByVal Drt As Droite) As Double
         Get
            Dim Vct1 As New Vecteur(Me.Pt0, Me.Pt1)
            Dim Vct2 As New Vecteur(Drt.Pt0, Drt.Pt1)
            Dim Vct1tV2 As Vecteur
            Dim Vct2tV1 As Vecteur
            Dim Vcd As Double
            Dim PourVct2 As Double
            Dim Pln As Plan
            Dim Vctx As Vecteur

            Vct1tV2 = ProdVect(Vct1, Vct2)
            Vct2tV1 = ProdVect(Vct2, Vct1tV2)
            ' Near-parallel lines return the sentinel 1000000; the vector is not yet unit length
            ' here, so the 0.001 threshold scales with the lengths of both lines.
            If Vct2tV1.Longueur < 0.001 Then Return 1000000
            Vct2tV1.Longueur = 1

            Pln = New Plan(Drt.Pt0, Vct2tV1)
            Vctx = New Vecteur(Me.Pt0.X, Me.Pt0.Y, Me.Pt0.Z)
            Vcd = ProdScal(Vctx, Vct2tV1)
            PourVct2 = ProdScal(Vct1, Vct2tV1)
            Return (Pln.D - Vcd) / PourVct2
         End Get
      End Property

      ''' <summary>
      ''' Midpoint of the drawn range, e.g. u0 = 0.2 and u1 = 0.6 give PointU(0.4).
      ''' </summary>
      Public ReadOnly Property Milieu As Coordonnées
         Get
            Return Me.PointU((u0 + u1) / 2)
         End Get
      End Property

      ''' <summary>
      ''' Converts the segment Pt0–Pt1 into a two-point CourbeLT carrying this line's width, style
      ''' and link.
      ''' </summary>
      Public ReadOnly Property MiCô As CourbeLT
         Get
            With Me
               Dim Courbe As CourbeLT
               Dim PointsCourbe As New Collection
               PointsCourbe.Add(.Pt0)
               PointsCourbe.Add(.Pt1)
               Courbe = New CourbeLT(PointsCourbe)
               Courbe.Tangenter(Nothing)
               Courbe.Valider()
               Courbe.Largeur = .Largeur
               Courbe.Style = .Style
               Courbe.Lien = .Lien
               Courbe.Visible = True
               Return Courbe
            End With

         End Get

      End Property

   End Structure    ' Droite    Droite    Droite

   '===============================
   '     stucture Rappel
   '===============================
   Structure Rappel
      Private Drtx As Droite
      Private Drty As Droite
      Private Drtz As Droite

      ''' <summary>
      ''' Builds three construction lines through Crdn, parallel to the X, Y and Z axes and reaching
      ''' ±100000·Unité along their own axis.
      ''' </summary>
      Sub New(ByVal Mat(,) As Double, ByVal Crdn As Coordonnées)
         ' When row k of Mat is 0 in both columns 0 and 1, coordinate k of Crdn is pushed to
         ' 100000·Unité; that shift reaches only the other two lines, since each line overwrites
         ' its own coordinate at both ends.
         If Mat(0, 0) = 0 And Mat(0, 1) = 0 Then Crdn.X = 100000 * Unité
         If Mat(1, 0) = 0 And Mat(1, 1) = 0 Then Crdn.Y = 100000 * Unité
         If Mat(2, 0) = 0 And Mat(2, 1) = 0 Then Crdn.Z = 100000 * Unité
         Drtx.Pt0 = Crdn : Drtx.Pt1 = Crdn : Drtx.Pt0.X = -100000 * Unité : Drtx.Pt1.X = 100000 * Unité
         Drty.Pt0 = Crdn : Drty.Pt1 = Crdn : Drty.Pt0.Y = -100000 * Unité : Drty.Pt1.Y = 100000 * Unité
         Drtz.Pt0 = Crdn : Drtz.Pt1 = Crdn : Drtz.Pt0.Z = -100000 * Unité : Drtz.Pt1.Z = 100000 * Unité
         Drtx.u0 = 0 : Drtx.u1 = 1 : Drty.u0 = 0 : Drty.u1 = 1 : Drtz.u0 = 0 : Drtz.u1 = 1
         Drtx.Couleur = CouleurLigneRappel : Drty.Couleur = CouleurLigneRappel : Drtz.Couleur = CouleurLigneRappel
         Drtx.Largeur = 1 : Drty.Largeur = 1 : Drtz.Largeur = 1

      End Sub

      Public ReadOnly Property DroiteX As Droite
         Get
            Return Drtx
         End Get
      End Property

      Public ReadOnly Property DroiteY As Droite
         Get
            Return Drty
         End Get
      End Property

      Public ReadOnly Property DroiteZ As Droite
         Get
            Return Drtz
         End Get
      End Property

   End Structure    ' Rappel    Rappel


   '==================
   ' Structure Bézier
   '==================
   <Serializable()>
   Structure Bézier
      ''' <summary>
      ''' Réseau holds the control points and Lieu the sampled polyline built by Valider; both are
      ''' 1-based Collections of Coordonnées.
      ''' </summary>
      Public Réseau As Collection
      Public Lieu As Collection
      Public Couleur As Color
      Public Style() As Single
      Public StyleRéseau() As Single
      Public Largeur As Single
      Public u0, u1 As Double
      Public Visible As Boolean
      Public Lien As Int64

      ''' <summary>
      ''' Rebuilds Lieu from Réseau and returns False only when there are no control points. One or
      ''' two points are copied as they are; more are sampled through PointU and TangenteU, 100
      ''' steps per span, and handed to OptimisePoints with tolerance 0.1 and the tangents.
      ''' </summary>
      Function Valider() As Boolean
         ' A range of 0..0 is taken as unset and widened to 0..1.
         If u0 = 0 And u1 = 0 Then u1 = 1
         Lieu = New Collection
         '============ Avec au maxi deux points
         If Réseau.Count = 0 Then Return False

         If Réseau.Count < 3 Then
            Dim u As Double
            Dim PtCrd As Coordonnées
            For Each Coord As Coordonnées In Réseau
               PtCrd = Coord
               Lieu.Add(PtCrd)
            Next
            Return True
         End If
         '================= Avec plus de deux points
         Dim Pas As Double
         Dim PointsBz As Collection
         Dim TangentesBz As Collection
         Dim uc As CourbeLT

         ' E.g. four control points give Pas = 1/300 and 301 samples; the loop bound 1 + Pas/2
         ' makes sure u = 1 is still sampled when the summed steps land slightly above 1.
         Pas = 1 / (100 * (Réseau.Count - 1))
         PointsBz = New Collection
         TangentesBz = New Collection
         For uk = 0 To 1 + Pas / 2 Step Pas
            PointsBz.Add(PointU(uk))
            TangentesBz.Add(TangenteU(uk))
         Next
         Lieu = OptimisePoints(PointsBz, 0.1, TangentesBz)
         Return True
      End Function

      ''' <summary>
      ''' Sum of chord lengths along Lieu; an empty or single-point Lieu gives 0.
      ''' </summary>
      Public ReadOnly Property Longueur As Double
         Get
            Dim Lg As Double = 0
            If Lieu.Count > 0 Then
               For k = 1 To Lieu.Count - 1
                  Lg += DistPP(Lieu(k), Lieu(k + 1))
               Next
            End If
            Return Lg
         End Get
      End Property

      ''' <summary>
      ''' Each point is added to a new Collection, so a later Add or Remove on Points does not
      ''' change Réseau; Valider then builds Lieu.
      ''' </summary>
      Public Sub New(ByVal Points As Collection)
         u0 = 0
         u1 = 1
         Style = StyleContinu
         StyleRéseau = StyleMixte
         Couleur = CouleurParDéfaut
         Largeur = 1
         Visible = False
         Réseau = New Collection
         For Each Coord As Coordonnées In Points
            Dim Crd As Coordonnées
            Crd = Coord
            Réseau.Add(Crd)
         Next
         Valider()
      End Sub
      ''' <summary>
      ''' Leaves Lieu unset and Réseau empty, so Lieu-based members such as Taille, Longueur and the
      ''' indexer need points added and Valider called first.
      ''' </summary>
      Public Sub New(ByVal Ori As Double, ByVal Ext As Double)
         u0 = Ori
         u1 = Ext
         Style = StyleContinu
         StyleRéseau = StyleMixte
         Couleur = CouleurParDéfaut
         Largeur = 1
         Réseau = New Collection
      End Sub

      Public ReadOnly Property Taille As Int32 ' returns 1-basée
         Get
            Return Lieu.Count
         End Get
      End Property
      Default Public ReadOnly Property Points(ByVal Indice As Int32) As Coordonnées
         Get
            ' Out-of-range indices return a default Coordonnées rather than throwing.
            If Indice < 1 Or Indice > Lieu.Count Then Return Nothing
            Dim Crd As Coordonnées
            Dim Coord As Coordonnées
            Crd = CType(Lieu.Item(Indice), Coordonnées)
            Return Crd
         End Get
      End Property
      Public ReadOnly Property NbPoints As Integer
         Get
            Return Lieu.Count
         End Get

      End Property

      ''' <summary>
      ''' Number of segments in Lieu, never below 1.
      ''' </summary>
      Public ReadOnly Property Intervalles As Integer
         Get
            Dim i As Integer = Lieu.Count - 1
            If i < 1 Then i = 1
            Return i
         End Get
      End Property

      ''' <summary>
      ''' Bernstein form of degree n = Réseau.Count − 1: Σ C(n,i)·u^i·(1−u)^(n−i)·P(i+1), the +1
      ''' because Réseau is 1-based; e.g. three points at u = 0.5 are weighed 0.25, 0.5 and 0.25.
      ''' Fewer than two points return a default Coordonnées.
      ''' </summary>
      Public ReadOnly Property PointU(ByVal u As Double) As Coordonnées
         Get
            Dim n As Int16 = Réseau.Count - 1
            Dim i As Int16
            Dim j As Int16
            Dim Fct As Double
            Dim Fct2 As Double

            If n < 1 Then Return Nothing
            PointU = New Coordonnées
            For i = 0 To n
               Fct = Fact(n) / (Fact(i) * Fact(n - i))
               Fct2 = (1 - u) ^ (n - i)
               PointU.X += Fct * u ^ i * Fct2 * Réseau.Item(i + 1).X
               PointU.Y += Fct * u ^ i * Fct2 * Réseau.Item(i + 1).Y
               PointU.Z += Fct * u ^ i * Fct2 * Réseau.Item(i + 1).Z
            Next
         End Get
      End Property

      ''' <summary>
      ''' Unit tangent at u. With two control points it is the direction from the first to the
      ''' second, so at least two are needed. Otherwise de Casteljau reduction runs Count − 2
      ''' passes, each replacing point k by the interpolation of k and k+1 and then dropping the
      ''' last point, and the two survivors give the direction.
      ''' </summary>
      Public ReadOnly Property TangenteU(ByVal u As Double) As Vecteur
         Get
            Dim Tgte As Vecteur
            Dim TmpBz As Collection
            Dim Crd, Crd0, Crd1 As Coordonnées
            TmpBz = New Collection
            If Réseau.Count < 3 Then
               Crd0 = CType(Réseau.Item(1), Coordonnées)
               Crd1 = CType(Réseau.Item(2), Coordonnées)
               Tgte.X = Crd1.X - Crd0.X : Tgte.Y = Crd1.Y - Crd0.Y : Tgte.Z = Crd1.Z - Crd0.Z : Tgte.Longueur = 1
               Return Tgte
            End If
            For k = 1 To Réseau.Count
               TmpBz.Add(Réseau(k))
            Next
            For j = 1 To Réseau.Count - 2
               For k = 1 To TmpBz.Count - 1
                  ' Crd1 is read before position k is replaced, and inserting before k after
                  ' removing k puts the new point back at index k, so the next step still reads
                  ' original points at k+1 and k+2.
                  Crd0 = CType(TmpBz(k), Coordonnées)
                  Crd1 = CType(TmpBz(k + 1), Coordonnées)
                  Crd.X = Crd0.X + u * (Crd1.X - Crd0.X)
                  Crd.Y = Crd0.Y + u * (Crd1.Y - Crd0.Y)
                  Crd.Z = Crd0.Z + u * (Crd1.Z - Crd0.Z)
                  TmpBz.Remove(k)
                  TmpBz.Add(Crd, , k)
               Next
               TmpBz.Remove(TmpBz.Count)
            Next
            Tgte.X = TmpBz.Item(2).X - TmpBz.Item(1).X
            Tgte.Y = TmpBz.Item(2).Y - TmpBz.Item(1).Y
            Tgte.Z = TmpBz.Item(2).Z - TmpBz.Item(1).Z
            Tgte.Longueur = 1
            Return Tgte
         End Get
      End Property

      ''' <summary>
      ''' Approximate parameter of the curve point nearest Pt: PointU is sampled every 0.01 (101
      ''' points) and each chord is tried as a Droite; among feet lying inside their chord the
      ''' closest wins with u = (k − 1 + uPt) / (s.Count − 1), e.g. k = 3 and uPt = 0.5 give 2.5 /
      ''' 100 = 0.025.
      ''' </summary>
      Public ReadOnly Property Upoint(ByVal Pt As Coordonnées) As Double
         Get
            Dim Dist As Double
            Dim k As Integer
            Dim uCp As Double
            Dim uPt As Double
            Const Du As Double = 0.01
            Dim Lser As Double = 1000000
            Dim s As Collection
            uCp = 0
            s = New Collection
            Do
               s.Add(PointU(uCp))
               uCp += Du
            Loop Until uCp > 1.001
            Upoint = 0
            Dim Drt As Droite
            Dim Pr As Coordonnées
            For k = 1 To s.Count - 1
               Drt = New Droite(0, 1)
               Drt.Pt0 = s.Item(k)
               Drt.Pt1 = s.Item(k + 1)
               uPt = Drt.Upoint(Pt)
               If uPt >= 0 And uPt <= 1 Then
                  Dist = DistPD(Pt, Drt)
                  If Dist < Lser Then
                     Lser = Dist
                     Upoint = (k + uPt - 1) / (s.Count - 1)
                  End If
               End If
            Next

            ' No foot fell inside any chord, or the best answer was exactly 0: the nearest sample
            ' point is tried, and since Lser is kept it replaces a chord answer only when strictly
            ' closer.
            If Upoint = 0 Then
               Dim i As Int32 = 0
               For Each c As Coordonnées In s
                  i += 1
                  Dist = DistPP(Pt, c)
                  If Dist < Lser Then
                     Lser = Dist
                     Upoint = (i - 1) / (s.Count - 1)
                  End If
               Next

            End If

         End Get
      End Property

      ''' <summary>
      ''' Offsets through the CourbeLT form given by MiCô; the freshly created CourbeLT is replaced
      ''' at once by that result.
      ''' </summary>
      Public ReadOnly Property Parallèle(ByVal Distance As Double, ByVal Où As Coordonnées, ByVal Dess1 As Dessin) As CourbeLT
         Get
            Dim CourbeLT As CourbeLT
            CourbeLT = New CourbeLT
            CourbeLT = Me.MiCô
            Return CourbeLT.Parallèle(Distance, Où, Dess1)
         End Get
      End Property

      ''' <summary>
      ''' Keeps the odd-numbered points of Lieu up to Count − 2 plus the last one, each with the
      ''' tangent at its parameter found by Upoint and the last with TangenteU(1); e.g. seven points
      ''' keep 1, 3, 5 and 7. Needs a non-empty Lieu.
      ''' </summary>
      Public ReadOnly Property MiCô As CourbeLT
         Get
            Dim PtCô As Collection
            Dim TgCô As Collection
            Dim Courbe As CourbeLT
            PtCô = New Collection
            TgCô = New Collection

            For k = 1 To Me.Lieu.Count - 2 Step 2
               PtCô.Add(Lieu(k))
               TgCô.Add(Me.TangenteU(Upoint(Lieu(k))))
            Next
            PtCô.Add(Lieu(Lieu.Count))
            TgCô.Add(Me.TangenteU(1))
            Courbe = New CourbeLT(PtCô, TgCô)
            Courbe.Largeur = Largeur
            Courbe.Style = Style
            Courbe.Lien = Lien
            Courbe.Visible = True
            Return Courbe
         End Get
      End Property

      ''' <summary>
      ''' Foot of Pt on the polyline Lieu: the nearest perpendicular foot lying inside a chord, else
      ''' the nearest vertex; an empty Lieu gives a default Coordonnées.
      ''' </summary>
      Public ReadOnly Property ProjPoint(ByVal Pt As Coordonnées) As Coordonnées
         Get
            Dim Coord As Coordonnées
            Dim u As Double
            Dim Dist As Double
            Dim Lser As Double = 1000000

            For k = 1 To Lieu.Count - 1
               Dim Drt As New Droite(0, 1)
               Drt.Pt0 = Lieu(k)
               Drt.Pt1 = Lieu(k + 1)
               u = Drt.Upoint(Pt)
               If u >= 0 And u <= 1 Then
                  Dist = DistPD(Pt, Drt)
                  If Dist < Lser Then
                     Lser = Dist
                     Coord = Drt.PointU(u)
                  End If
               End If
            Next

            If Lser = 1000000 Then
               For Each p As Coordonnées In Lieu
                  Dist = DistPP(Pt, p)
                  If Dist < Lser Then
                     Lser = Dist
                     Coord = p
                  End If
               Next
            End If
            Return Coord
         End Get
      End Property
   End Structure    ' Bézier    Bezier    Bézier    Bézier

   <Serializable()> Partial Public Structure SurfaceBézier
      Public CouleurRéseaux As Color
      Public StyleContours() As Single
      Public StyleIsos() As Single
      Public Largeur As Single
      ''' <summary>
      ''' Stores the given Collection as Réseaux and sets black colours, continuous styles and width
      ''' 1.
      ''' </summary>
      Public Sub New(ByVal Résx As Collection)
         Réseaux = Résx
         CouleurContours = Color.Black
         CouleurRéseaux = Color.Black
         CouleurIsos = Color.Black
         StyleContours = StyleContinu
         StyleIsos = StyleContinu
         Largeur = 1
      End Sub
   End Structure

End Module
