Option Strict Off
Option Explicit On

Imports System.Math

Partial Module ModuleGéométrie

    Partial Public Structure Déplacement
        Public Matrice(,) As Double
        Public Vecteur As Vecteur

        ''' <summary>
        ''' Builds the matrix M⁻¹·diag(1,1,Rapport)·M, where M is the plane's 3×3 matrix. Only the
        ''' component along M's third row is scaled by Rapport, so Rapport = 1 gives the identity.
        ''' </summary>
        Public Sub New(ByVal Rapport As Double, ByVal Pln As Plan)
            '***détermine une matrice de transformation de coordonnées tridimensionnelles 
            'par changement de plan de projection dans une direction oblique
            Dim MatDex(2, 2) As Double, MatPl(,) As Double, Coord As Coordonnées, CoordD As Coordonnées
            Dim iLgn As Integer, iCol As Integer

            ' With no plane matrix, Matrice stays Nothing and Vecteur keeps its default value.
            If Pln.Matrice Is Nothing Then Exit Sub
            For iLgn = 0 To 2
                For iCol = 0 To 2
                    MatDex(iLgn, iCol) = Pln.Matrice(iLgn, iCol)
                Next
            Next
            ReDim MatPl(2, 2)
            ' The inverse must come from the unscaled matrix. It has to be taken before the third
            ' row is multiplied by Rapport.
            Inverse(MatDex, MatPl)

            MatDex(2, 0) = MatDex(2, 0) * Rapport
            MatDex(2, 1) = MatDex(2, 1) * Rapport
            MatDex(2, 2) = MatDex(2, 2) * Rapport
            ProdMat(Matrice, MatPl, MatDex)

            Coord = New Coordonnées(Pln.Décalage.X, Pln.Décalage.Y, Pln.Décalage.Z)
            CoordD = Déplace(Coord, Matrice, New Vecteur(0, 0, 0))
            ' The translation is built from the plane offset and its image, so the offset point
            ' stays in place after the move.
            Vecteur = New Vecteur(CoordD, Coord)

        End Sub

        ''' <summary>
        ''' Builds an orthonormal frame whose third axis is the line. Both cross axes are scaled by
        ''' Affinité and the along-line axis is left unscaled. Distances to the line are multiplied
        ''' by Affinité.
        ''' </summary>
        Public Sub New(ByVal Affinité As Double, ByVal Drt As Droite)
            '***détermine une matrice de transformation de coordonnées tridimensionnelles par changement 
            'de plan de projection obliquement dans une direction appartenant au plan de projection 
            Dim Coord As Coordonnées, CoordD As Coordonnées
            Dim Mat(,) As Double, MatInv(,) As Double
            Dim V As Vecteur, VY As Vecteur, VX As Vecteur

            ReDim Mat(2, 2)
            ReDim MatInv(2, 2)
            ReDim Matrice(2, 2)
            Vecteur = New Vecteur
            V = New Vecteur(Drt.Pt0, Drt.Pt1)
            V.Longueur = 1
            ' The helper axis is taken away from the dominant component of V, so the cross product
            ' below never comes out near zero. For V = (0.9, 0.1, 0.4) it uses Y.
            If Abs(V.X) > Abs(V.Y) And Abs(V.X) > Abs(V.Z) Then : VY = New Vecteur(0, 1, 0)
            ElseIf Abs(V.Y) > Abs(V.X) And Abs(V.Y) > Abs(V.Z) Then : VY = New Vecteur(0, 0, 1)
            Else : VY = New Vecteur(1, 0, 0)
            End If
            VX = ProdVect(V, VY)
            VX.Longueur = 1
            ' VX and V are unit length and orthogonal, so VY is already unit length and needs no
            ' normalising.
            VY = ProdVect(VX, V)
            Mat(0, 0) = VX.X : Mat(0, 1) = VX.Y : Mat(0, 2) = VX.Z
            Mat(1, 0) = VY.X : Mat(1, 1) = VY.Y : Mat(1, 2) = VY.Z
            Mat(2, 0) = V.X : Mat(2, 1) = V.Y : Mat(2, 2) = V.Z
            Inverse(Mat, MatInv)
            Mat(0, 0) = Mat(0, 0) * Affinité : Mat(0, 1) = Mat(0, 1) * Affinité : Mat(0, 2) = Mat(0, 2) * Affinité
            Mat(1, 0) = Mat(1, 0) * Affinité : Mat(1, 1) = Mat(1, 1) * Affinité : Mat(1, 2) = Mat(1, 2) * Affinité
            ProdMat(Matrice, MatInv, Mat)

            Coord = New Coordonnées(Drt.Pt0.X, Drt.Pt0.Y, Drt.Pt0.Z)
            CoordD = Déplace(Coord, Matrice, New Vecteur(0, 0, 0))
            ' Same anchor rule as above: Pt0 is left where it is.
            Vecteur = New Vecteur(CoordD, Coord)

        End Sub
    End Structure

    Public Structure Symbole
        Public Nom As String
        Public Tag As String
        Public Géométrie As Collection
        Public Ecritures As Collection
        'Repère
        Public HVA As String
        Public Orientation As Double
        Public Position As Vecteur
        Public Xmin As Double
        Public Xmax As Double
        Public Ymin As Double
        Public Ymax As Double
        Public Couleur As System.Drawing.Color
        Public Visible As Boolean
        'Descripteurs sémantiques
        Public LienPrincipal As Collection
        Public LienRéférent As Collection

        Public Sub New(ByVal Modèle As Symbole)

            Me.Nom = Modèle.Nom
            Me.Tag = Modèle.Tag
            Me.Géométrie = New Collection
            ' Modèle.Géométrie must not be Nothing. Only the collection is new; its items are the
            ' same entries as in the model.
            For Each O In Modèle.Géométrie
                Me.Géométrie.Add(O)
            Next
            Me.Ecritures = New Collection
            ' The copy always gets an Ecritures collection, even when the model has none.
            If Modèle.Ecritures IsNot Nothing Then
                Dim Txt As Texte
                For Each O In Modèle.Ecritures
                    ' Every item must be a Texte or the cast throws.
                    Txt = CType(O, Texte)
                    Me.Ecritures.Add(Txt)
                Next
            End If
            Me.HVA = Modèle.HVA
            Me.Orientation = Modèle.Orientation
            Me.Position = Modèle.Position
            Me.Xmin = Modèle.Xmin
            Me.Xmax = Modèle.Xmax
            Me.Ymin = Modèle.Ymin
            Me.Ymax = Modèle.Ymax
            Me.Couleur = Modèle.Couleur
            Me.Visible = Modèle.Visible
            ' Link collections stay Nothing when the model's are Nothing.
            If Modèle.LienPrincipal IsNot Nothing Then
                Me.LienPrincipal = New Collection
                For Each O In Modèle.LienPrincipal
                    Me.LienPrincipal.Add(O)
                Next
            End If
            If Modèle.LienRéférent IsNot Nothing Then
                Me.LienRéférent = New Collection
                For Each O In Modèle.LienRéférent
                    Me.LienRéférent.Add(O)
                Next
            End If
        End Sub

    End Structure

    Public Structure Zone
        Public Contour As Collection
        Public Couleur As System.Drawing.Color
        Public Visible As Boolean
        Public Transparence As Byte
        Public Tag As String
        Public Sub New(ByVal Cont As Collection, ByVal Coul As System.Drawing.Color, ByVal Vis As Boolean,
                       ByVal Trans As Byte, ByVal Tg As String)
            ' The caller's collection is stored as is. Later changes to it show up in the zone.
            Me.Contour = Cont
            Me.Couleur = Coul
            Me.Visible = Vis
            Me.Transparence = Trans
            Me.Tag = Tg
        End Sub
    End Structure

    Public Structure Texte
        Public Position As Coordonnées
        Public Chaine As String
        Public Couleur As Color
        Public Visible As Boolean
        Public Tag As String
        Public Police As Font
        Public Alignement As Byte

        Public Sub New(ByVal Pos As Coordonnées, ByVal Chain As String, ByVal Coul As Color, ByVal Vis As Boolean,
                       ByVal Tague As String, ByVal Polce As Font, ByVal Align As Byte)
            Me.Position = Pos
            Me.Chaine = Chain : Me.Couleur = Coul : Me.Visible = Vis
            Me.Tag = Tague : Me.Police = Polce : Me.Alignement = Align
        End Sub
    End Structure

    ''' <summary>
    ''' Courbe paramétrique de type ellipse dans une projection cavalière
    ''' </summary>
    Public Structure Ellipse
        Public XCentre As Double, YCentre As Double
        Public Orientation As Double, Rapport As Double
        Public Rayon As Double
        Public u0 As Double, u1 As Double
        Public Couleur As Color
        Public Style() As Single
        Public Largeur As Single

        Public ReadOnly Property Courbe As CourbeLT
            'propriété créant une instance de la forme GT de l'ellipse
            Get
                ' Each read builds a new curve, so changes to the result are not kept.
                Courbe = New CourbeLT(New Collection)
                Courbe.Couleur = Couleur
                Courbe.CouleurTg = CouleurTangente
                Courbe.Largeur = Largeur
                Courbe.Style = Style
                Courbe.Visible = True

                Dim Sommet As New Coordonnées, du As Double, du0 As Double
                ' The ellipse is sampled every 10 degrees, and the step sign follows the direction
                ' from u0 to u1.
                du0 = 10 * PI / 180
                If u1 < u0 Then du0 = -du0
                ' The bound stops half a step short of u1, so no sample lands on or very close to
                ' the end point added below. With u0 = 0 and u1 = 20°, this gives samples 0 and
                ' 10°, then 20°. With u0 = u1 the loop is skipped and the curve holds a single
                ' point.
                For du = u0 To u1 - du0 / 2 Step du0
                    ' Semi-axes are Rayon and Rayon·Rapport, turned by Orientation. The points lie
                    ' in X–Z and Y is never set.
                    Sommet.X = XCentre + Rayon * Cos(du) * Cos(Orientation) - Rayon * Sin(du) * Rapport * Sin(Orientation)
                    Sommet.Z = YCentre + Rayon * Cos(du) * Sin(Orientation) + Rayon * Sin(du) * Rapport * Cos(Orientation)
                    Courbe.Lieu.Add(Sommet)
                Next
                Sommet.X = XCentre + Rayon * Cos(u1) * Cos(Orientation) - Rayon * Sin(u1) * Rapport * Sin(Orientation)
                Sommet.Z = YCentre + Rayon * Cos(u1) * Sin(Orientation) + Rayon * Sin(u1) * Rapport * Cos(Orientation)
                Courbe.Lieu.Add(Sommet)
                Courbe.Tangenter(Nothing)
                Courbe.Valider()
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Structure définissant une cote 
    ''' </summary>
    Public Structure Cote
        Public Type As Byte ', types définis dans les modules de mesure
        'ou de construction 
        '100 - distance entre deux sommets
        'un segment
        '101 - distance entre une cote et un sommet, une droite
        '102 - distance entre deux droites quelconques
        '103 - distance entre un plan et un sommet, une droite ou un plan
        '110 - distance entre un point et un cercle
        '111 - distance entre un point et une sphère
        '120 - distance entre un point et un rectangle
        '121 - distance entre un point et un cube
        Public PointA As Point3D
        Public PointB As Point3D
        Public PointCote As Point3D
        Public PointTexte As Point3D
        Public DroiteA As Droite
        Public DroiteB As Droite
        Public Cercle As Cercle
        ', données numériques associées
        'pour un angle, on donne les coordonnées du sommet,
        'pour un dièdre, le premier point de l'axe 
        Public Text As String
        Public Valeur As Double
        Public Format As String
        'propriétés graphiques
        Public Couleur As System.Drawing.Color
        Public Visible As Boolean
        Public Tag As String
        Public Police As Font
        Public TailleDesFlèches As Byte

    End Structure

    ''' <summary>
    ''' Valeurs de Cote.Type tracées par Dessin
    ''' </summary>
    Public Enum IdCote As Byte
        absolue = 1
        Rayon = 2
        Abscisse = 11
        ordonnée = 12
    End Enum

    ''' <summary>
    ''' Valeurs de Cote.Type lues dans les fichiers MiCôPlan 3
    ''' </summary>
    Public Enum TypeCote As Byte
        CoteSegment = 1
        CoteDroiteDroite = 2
        CoteParallèle = 31
        CoteIntersection = 32
        CoteRayonD = 41
        CoteRayonA = 42
    End Enum

End Module
