' Moves 3D primitives between reference frames. Déplace multiplies a point, taken as a row vector,
' by a 3×3 matrix and then adds a translation, and Replace undoes this by subtracting the
' translation and applying the transposed matrix. Monter and Démonter pick the entity's kind from
' its runtime type name and apply these two functions to every stored point, tangent, centre or
' embedded frame matrix, then call the entity's Valider. Inverse and ProdMat compose and invert
' the frame matrices of circles and planes. The three shared axis points each lie 30 units along
' one axis, and Picto holds a shared collection.
Partial Module ModuleGéométrie

    Public Picto As Collection     'Réseau des primitives de coupe
    Public AxeX As New Coordonnées(30, 0, 0)
    Public AxeY As New Coordonnées(0, 30, 0)
    Public AxeZ As New Coordonnées(0, 0, 30)

    Public Sub MessageErreur(ByVal Message As String)
        MsgBox(Message, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' The rows of Matrice are the images of the unit axes: the new X is the dot product of
    ''' Position with column 0. Example: for rows (0,1,0), (-1,0,0), (0,0,1), a quarter turn about
    ''' Z, the point (1,0,0) becomes (0,1,0) before the translation is added.
    ''' </summary>
    Public Function Déplace(ByVal Position As Coordonnées, ByVal Matrice As Double(,), Optional ByVal Vecteur As Vecteur = Nothing) As Coordonnées
        'Déplacement d'un point avec changement du trièdre de référence
        If Matrice Is Nothing Then Return New Coordonnées(Position.X + Vecteur.X, Position.Y + Vecteur.Y, Position.Z + Vecteur.Z)
        Dim Resultat As New Coordonnées
        Resultat.X = Position.X * Matrice(0, 0) + Position.Y * Matrice(1, 0) + Position.Z * Matrice(2, 0)
        Resultat.Y = Position.X * Matrice(0, 1) + Position.Y * Matrice(1, 1) + Position.Z * Matrice(2, 1)
        Resultat.Z = Position.X * Matrice(0, 2) + Position.Y * Matrice(1, 2) + Position.Z * Matrice(2, 2)
        ' The translation is added after the rotation, so Vecteur is expressed in the destination
        ' frame.
        Resultat.X += Vecteur.X
        Resultat.Y += Vecteur.Y
        Resultat.Z += Vecteur.Z
        Return Resultat
    End Function

    ''' <summary>
    ''' The translation is subtracted first because Déplace added it last. The product then uses the
    ''' rows of Matrice instead of its columns, which applies the transpose. This is the inverse
    ''' only for an orthonormal frame. Example with the quarter-turn matrix from Déplace and a zero
    ''' Vecteur: (0,1,0) returns to (1,0,0).
    ''' </summary>
    Public Function Replace(ByVal Position As Coordonnées, ByVal Matrice As Double(,), Optional ByVal Vecteur As Vecteur = Nothing) As Coordonnées
        'Replacement d'un point dans le précédent trièdre (identique à la multiplication par l'inverse de la matrice)
        Dim Intermédiaire, Resultat As Coordonnées
        Intermédiaire.X = Position.X - Vecteur.X
        Intermédiaire.Y = Position.Y - Vecteur.Y
        Intermédiaire.Z = Position.Z - Vecteur.Z
        Resultat.X = Intermédiaire.X * Matrice(0, 0) + Intermédiaire.Y * Matrice(0, 1) + Intermédiaire.Z * Matrice(0, 2)
        Resultat.Y = Intermédiaire.X * Matrice(1, 0) + Intermédiaire.Y * Matrice(1, 1) + Intermédiaire.Z * Matrice(1, 2)
        Resultat.Z = Intermédiaire.X * Matrice(2, 0) + Intermédiaire.Y * Matrice(2, 1) + Intermédiaire.Z * Matrice(2, 2)
        Return Resultat
    End Function

    ''' <summary>
    ''' The entity kind is chosen by comparing the full nested type name as a string. A renamed type
    ''' or namespace, or a kind not listed, falls through with no Case Else and comes back unchanged
    ''' in Élément.
    ''' </summary>
    Public Function Monter(ByVal Entité As Object, ByVal Matrice As Object, Optional ByVal Vecteur As Vecteur = Nothing) As Object
        'Construction de l'objet déplacé dans un nouveau trièdre de référence   
        Dim Crd As Coordonnées
        Dim ZéroVect As New Vecteur(0, 0, 0)
        Dim Élément As Object = Entité

        Select Case Entité.GetType.ToString

            Case "Vallevo.ModuleGéométrie+Point3D"
                'Calcul à partir des coordonnées
                Crd = Déplace(Entité.Coor, Matrice, Vecteur)
                Dim Point As Point3D = Entité
                Point.Coor = Crd
                Élément = Point

            Case "Vallevo.ModuleGéométrie+Droite"
                'Déplace les 2 points formant la droite
                Dim Ligne As Droite = Entité
                Ligne.Pt0 = Déplace(Ligne.Pt0, Matrice, Vecteur)
                Ligne.Pt1 = Déplace(Ligne.Pt1, Matrice, Vecteur)
                Élément = Ligne

            Case "Vallevo.ModuleGéométrie+Cercle"
                'Changement dans la matrice inclue dans le cercle
                Dim Arc As Cercle = Entité
                Dim NouvArc As Cercle = Arc
                ' The circle's own frame is composed with the move, Arc.Matrice first and then
                ' Matrice, which matches the row-vector order of Déplace. ProdMat treats a missing
                ' Arc.Matrice as identity.
                ProdMat(NouvArc.Matrice, Arc.Matrice, Matrice)
                ' A negative determinant means the move mirrors the frame. The second row is
                ' negated to make the frame right-handed again, and both angles are negated to
                ' compensate for the flipped second axis.
                If Déterminant(NouvArc.Matrice) < 0 Then
                    NouvArc.Alpha0 = -NouvArc.Alpha0
                    NouvArc.Alpha1 = -NouvArc.Alpha1
                    NouvArc.Matrice(1, 0) = -NouvArc.Matrice(1, 0)
                    NouvArc.Matrice(1, 1) = -NouvArc.Matrice(1, 1)
                    NouvArc.Matrice(1, 2) = -NouvArc.Matrice(1, 2)
                    ' After the row flip, an orthogonal frame has a determinant of exactly 1
                    ' within 1e-10. Any other value only raises an informational message, and
                    ' processing continues.
                    If Math.Abs(Déterminant(NouvArc.Matrice) - 1) > 0.0000000001 Then _
                        MsgBox("La matrice n'est pas orthogonale", MsgBoxStyle.Information, "ANOMALIE")
                End If
                ' The centre is stored as a vector but is moved like a point, with the full
                ' translation.
                Crd = New Coordonnées(Arc.Vecteur.X, Arc.Vecteur.Y, Arc.Vecteur.Z)
                Crd = Déplace(Crd, Matrice, Vecteur)
                NouvArc.Vecteur = New Vecteur(Crd.X, Crd.Y, Crd.Z)
                NouvArc.Rayon = Arc.Rayon
                ' Valider is called only after the matrix, centre and radius are all set.
                NouvArc.Valider(36)
                Élément = NouvArc

            Case "Vallevo.ModuleGéométrie+CourbeLT"
                'Déplace les éléments de la ligne polygonale
                Dim Courbe As CourbeLT = Entité
                Dim NouvCourbe As CourbeLT = Courbe
                ' A fresh collection receives the moved points, while Courbe.Lieu is still read as
                ' the source.
                NouvCourbe.Lieu = New Collection
                For Each Pt In Courbe.Lieu
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Lieu.Add(Déplace(PtS, Matrice, Vecteur))
                Next
                NouvCourbe.Tangentes0 = New Collection
                For Each Pt In Courbe.Tangentes0
                    Dim PtS As Coordonnées = Pt
                    ' Tangents are directions, so they are moved with a zero translation and only
                    ' the matrix applies.
                    NouvCourbe.Tangentes0.Add(Déplace(PtS, Matrice, ZéroVect))
                Next
                NouvCourbe.Tangentes1 = New Collection
                For Each Pt In Courbe.Tangentes1
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Tangentes1.Add(Déplace(PtS, Matrice, ZéroVect))
                Next
                NouvCourbe.Valider()
                Élément = NouvCourbe

            Case "Vallevo.ModuleGéométrie+Bézier"
                'Déplace les éléments de la grille représentant la courbe
                Dim Courbe As Bézier = Entité
                Dim NouvCourbe As Bézier = Courbe
                NouvCourbe.Réseau = New Collection
                For Each Pt In Courbe.Réseau
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Réseau.Add(Déplace(PtS, Matrice, Vecteur))
                Next
                NouvCourbe.Valider()
                Élément = NouvCourbe

            Case "Vallevo.ModuleGéométrie+Surface"
                'Déplace les N arcs méridiens
                Dim Surf As Surface = Entité
                Dim NouvSurf As Surface = Surf
                NouvSurf.Génératrices = New Collection
                For Each Objet In Surf.Génératrices
                    ' Each generating curve goes back through Monter, so it may be any kind
                    ' handled above.
                    NouvSurf.Génératrices.Add(Monter(Objet, Matrice, Vecteur))
                Next
                NouvSurf.Valider()
                Élément = NouvSurf

            Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                'Déplace les éléments du double réseau de polygones représentant la surface
                Dim Surf As SurfaceBézier = Entité
                Dim NouvSurf As SurfaceBézier = Surf
                NouvSurf.Réseaux = New Collection
                ' The surface is a collection of point collections. Each inner list is rebuilt so
                ' that the nesting keeps its shape.
                For Each Lst As Collection In Surf.Réseaux
                    Dim NouvLst As New Collection
                    For Each Pt In Lst
                        Dim PtS As Coordonnées = Pt
                        NouvLst.Add(Déplace(PtS, Matrice, Vecteur))
                    Next
                    NouvSurf.Réseaux.Add(NouvLst)
                Next
                NouvSurf.Valider(-1, -1)
                Élément = NouvSurf

            Case "Vallevo.ModuleGéométrie+Plan"
                'Incorpore la matrice et repère la primitive par son vecteur d'origine
                Dim Pln As Plan = Entité
                Dim NouvPln As Plan = Pln
                ' The plane's frame is composed the same way as a circle's, but no mirror
                ' correction is applied here.
                ProdMat(NouvPln.Matrice, Pln.Matrice, Matrice)
                Crd = New Coordonnées(Pln.Décalage.X, Pln.Décalage.Y, Pln.Décalage.Z)
                Crd = Déplace(Crd, Matrice, Vecteur)
                NouvPln.Décalage = New Vecteur(Crd.X, Crd.Y, Crd.Z)
                Élément = NouvPln
        End Select

        Return Élément
    End Function

    ''' <summary>
    ''' Démonter reverses Monter using Replace and an inverted matrix. It handles only points,
    ''' lines, circles, polylines and Bézier curves, and any other kind comes back unchanged.
    ''' Circles and curves are built as new objects, so Couleur, Largeur, Style and Visible are
    ''' copied across explicitly before Valider.
    ''' </summary>
    Public Function Démonter(ByVal Entité As Object, ByVal Matrice As Object, Optional ByVal Vecteur As Vecteur = Nothing) As Object
        'Construction de l'objet d'origine à partir du nouveau trièdre de référence   
        Dim Crd As Coordonnées
        Dim ZéroVect As New Vecteur(0, 0, 0)
        Dim Élément As Object = Entité

        Select Case Entité.GetType.ToString

            Case "Vallevo.ModuleGéométrie+Point3D"
                'Calcul à partir des coordonnées
                Dim AncPt As Coordonnées = Entité.Coor
                ' The result is a new Point3D built from the coordinates alone.
                Crd = Replace(AncPt, Matrice, Vecteur)
                Élément = New Point3D(Crd)

            Case "Vallevo.ModuleGéométrie+Droite"
                'Déplace les 2 points formant la droite
                Dim Ligne As Droite = Entité
                Ligne.Pt0 = Replace(Ligne.Pt0, Matrice, Vecteur)
                Ligne.Pt1 = Replace(Ligne.Pt1, Matrice, Vecteur)
                Élément = Ligne

            Case "Vallevo.ModuleGéométrie+Cercle"
                'Changement dans la matrice inclue dans le cercle
                Dim Arc As Cercle = Entité
                Dim NouvArc As New Cercle(Arc.Alpha0, Arc.Alpha1)
                Dim M(2, 2) As Double
                ' M must be allocated before the call, because the Cramer branch of Inverse fills
                ' the array it receives.
                Inverse(Matrice, M)
                ' Composing with the inverse undoes the Arc.Matrice × Matrice product made in
                ' Monter.
                ProdMat(NouvArc.Matrice, Arc.Matrice, M)
                Crd = New Coordonnées(Arc.Vecteur.X, Arc.Vecteur.Y, Arc.Vecteur.Z)
                Crd = Replace(Crd, Matrice, Vecteur)
                NouvArc.Vecteur = New Vecteur(Crd.X, Crd.Y, Crd.Z)
                NouvArc.Rayon = Arc.Rayon
                NouvArc.Couleur = Entité.Couleur
                NouvArc.Largeur = Entité.Largeur
                NouvArc.Style = Entité.Style
                NouvArc.Visible = Entité.Visible
                NouvArc.Valider(36)
                Élément = NouvArc

            Case "Vallevo.ModuleGéométrie+CourbeLT"
                'Déplace les éléments de la ligne polygonale
                Dim Courbe As CourbeLT = Entité
                Dim NouvCourbe As New CourbeLT(New Collection)
                For Each Pt In Courbe.Lieu
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Lieu.Add(Replace(PtS, Matrice, Vecteur))
                Next
                For Each Pt In Courbe.Tangentes0
                    Dim PtS As Coordonnées = Pt
                    ' Tangents are directions and are restored without a translation.
                    NouvCourbe.Tangentes0.Add(Replace(PtS, Matrice, ZéroVect))
                Next
                For Each Pt In Courbe.Tangentes1
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Tangentes1.Add(Replace(PtS, Matrice, ZéroVect))
                Next
                NouvCourbe.Couleur = Entité.Couleur
                NouvCourbe.Largeur = Entité.Largeur
                NouvCourbe.Style = Entité.Style
                NouvCourbe.Visible = Entité.Visible
                NouvCourbe.Valider()
                Élément = NouvCourbe

            Case "Vallevo.ModuleGéométrie+Bézier"
                'Déplace les éléments de la grille représentant la courbe
                Dim Courbe As Bézier = Entité
                Dim NouvCourbe As New Bézier(New Collection)
                For Each Pt In Courbe.Réseau
                    Dim PtS As Coordonnées = Pt
                    NouvCourbe.Réseau.Add(Replace(PtS, Matrice, Vecteur))
                Next
                NouvCourbe.Couleur = Entité.Couleur
                NouvCourbe.Largeur = Entité.Largeur
                NouvCourbe.Style = Entité.Style
                NouvCourbe.Visible = Entité.Visible
                NouvCourbe.Valider()
                Élément = NouvCourbe

        End Select

        Return Élément
    End Function

    ''' <summary>
    ''' When |det| is not within 1e-6 of 1, each entry is found by Cramer's rule. Matrice2(j,c) is
    ''' det(Matrice1 with column j replaced by unit vector e_c) divided by det. Otherwise the frame
    ''' is taken as orthonormal and its transpose is returned. The Cramer branch writes into the
    ''' array the caller supplies, while the transpose branch allocates a new one.
    ''' </summary>
    Public Sub Inverse(ByVal Matrice1 As Double(,), ByRef Matrice2 As Double(,))
        'Inversion de la matrice-trièdre de référence 1 dans la matrice-résultat 2.
        Dim M(2, 2), Det As Double
        Det = Déterminant(Matrice1)
        If Math.Abs(Math.Abs(Det) - 1) > 0.000001 Then
            ' Example for diag(2,1,1), where det = 2. Putting e0 into column 0 gives the identity
            ' with determinant 1, so Matrice2(0,0) = 0.5.
            For j As Byte = 0 To 2
                For i As Byte = 0 To 2
                    For k As Byte = 0 To 2 : M(i, k) = Matrice1(i, k) : Next
                Next
                ' This loop solves for column 0 of the inverse, and the next two loops solve for
                ' columns 1 and 2.
                M(0, j) = 1
                M(1, j) = 0
                M(2, j) = 0
                Matrice2(j, 0) = Déterminant(M) / Det
            Next
            For j As Byte = 0 To 2
                For i As Byte = 0 To 2
                    For k As Byte = 0 To 2 : M(i, k) = Matrice1(i, k) : Next
                Next
                M(0, j) = 0
                M(1, j) = 1
                M(2, j) = 0
                Matrice2(j, 1) = Déterminant(M) / Det
            Next
            For j As Byte = 0 To 2
                For i As Byte = 0 To 2
                    For k As Byte = 0 To 2 : M(i, k) = Matrice1(i, k) : Next
                Next
                M(0, j) = 0
                M(1, j) = 0
                M(2, j) = 1
                Matrice2(j, 2) = Déterminant(M) / Det
            Next
        Else
            ' The transpose is written into a new array, so the caller's variable is rebound
            ' instead of filled.
            Matrice2 = New Double(2, 2) {}
            For i As Byte = 0 To 2
                For j As Byte = 0 To 2
                    Matrice2(i, j) = Matrice1(j, i)
                Next
            Next
        End If
    End Sub

    Public Function ProdScal(ByVal V1 As Vecteur, ByVal V2 As Vecteur) As Double
        'Produit scalaire
        Return V1.X * V2.X + V1.Y * V2.Y + V1.Z * V2.Z
    End Function

    ''' <summary>
    ''' The result follows the right-hand rule. Example: (1,0,0) × (0,1,0) gives (0,0,1).
    ''' </summary>
    Public Function ProdVect(ByVal V1 As Vecteur, ByVal V2 As Vecteur) As Vecteur
        'Produit vectoriel
        Dim Resultat As Vecteur
        Resultat.X = V1.Y * V2.Z - V1.Z * V2.Y
        Resultat.Y = V1.Z * V2.X - V1.X * V2.Z
        Resultat.Z = V1.X * V2.Y - V1.Y * V2.X
        Return Resultat
    End Function

    ''' <summary>
    ''' The product is taken row by column, with Mat1 on the left. A missing Mat1 becomes the
    ''' identity. A missing Mat2 makes Mat refer to the same array as Mat1, without a copy.
    ''' </summary>
    Public Sub ProdMat(ByRef Mat As Double(,), ByVal Mat1 As Double(,), ByVal Mat2 As Double(,))
        'Multiplication des matrices 1 puis 2 dans le résultat Mat, si Mat1 est Nothing, Mat = Mat2
        'ou l'inverse si Mat2 est Nothing
        If Mat1 Is Nothing Then
            Mat1 = New Double(2, 2) {}
            Mat1(0, 0) = 1
            Mat1(1, 1) = 1
            Mat1(2, 2) = 1
        End If
        If Mat2 Is Nothing Then
            Mat = Mat1
        Else
            ' A new array is allocated before writing. Mat may therefore be the same variable as
            ' an operand, since the old arrays are only read.
            Mat = New Double(2, 2) {}
            Mat(0, 0) = Mat1(0, 0) * Mat2(0, 0) + Mat1(0, 1) * Mat2(1, 0) + Mat1(0, 2) * Mat2(2, 0)
            Mat(1, 0) = Mat1(1, 0) * Mat2(0, 0) + Mat1(1, 1) * Mat2(1, 0) + Mat1(1, 2) * Mat2(2, 0)
            Mat(2, 0) = Mat1(2, 0) * Mat2(0, 0) + Mat1(2, 1) * Mat2(1, 0) + Mat1(2, 2) * Mat2(2, 0)
            Mat(0, 1) = Mat1(0, 0) * Mat2(0, 1) + Mat1(0, 1) * Mat2(1, 1) + Mat1(0, 2) * Mat2(2, 1)
            Mat(1, 1) = Mat1(1, 0) * Mat2(0, 1) + Mat1(1, 1) * Mat2(1, 1) + Mat1(1, 2) * Mat2(2, 1)
            Mat(2, 1) = Mat1(2, 0) * Mat2(0, 1) + Mat1(2, 1) * Mat2(1, 1) + Mat1(2, 2) * Mat2(2, 1)
            Mat(0, 2) = Mat1(0, 0) * Mat2(0, 2) + Mat1(0, 1) * Mat2(1, 2) + Mat1(0, 2) * Mat2(2, 2)
            Mat(1, 2) = Mat1(1, 0) * Mat2(0, 2) + Mat1(1, 1) * Mat2(1, 2) + Mat1(1, 2) * Mat2(2, 2)
            Mat(2, 2) = Mat1(2, 0) * Mat2(0, 2) + Mat1(2, 1) * Mat2(1, 2) + Mat1(2, 2) * Mat2(2, 2)
        End If
    End Sub

    ''' <summary>
    ''' Example: from (0,0,0) to (3,4,0) gives 5.
    ''' </summary>
    Public Function DistPP(ByVal P1 As Coordonnées, ByVal P2 As Coordonnées) As Double
        'Distance entre le pont P1 et le point P2
        Return Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2 + (P2.Z - P1.Z) ^ 2)
    End Function

    ''' <summary>
    ''' The length of VD × VP is the area of the parallelogram on the two vectors, and dividing by
    ''' the base |VD| gives its height. Example: a line from (0,0,0) to (2,0,0) and the point
    ''' (1,3,0) give a cross product (0,0,6), so 6 / 2 = 3.
    ''' </summary>
    Public Function DistPD(ByVal Crd As Coordonnées, ByVal Drt As Droite) As Double
        'Distance du point Crd à la droite Drt (projection du vecteur (Pt0,Crd) sur la NORMALE au vecteur directeur)
        Dim VD, VP As Vecteur 'Vecteur Directeur et Vecteur Pt0-Crd
        VD = New Vecteur(Drt.Pt0, Drt.Pt1)
        VP = New Vecteur(Drt.Pt0, Crd)
        Return ProdVect(VD, VP).Longueur / VD.Longueur
    End Function

End Module
